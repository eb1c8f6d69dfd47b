Imports System.IO

Namespace pRoMiSeLanguage

    Public Class Language_Data
        Public Lang As String = ""
    End Class

    Public Class pRoMiSeLanguage

        ''' <summary>
        ''' The texts of one form and section in one language, in file order.
        ''' The file holds Form(ID) / Section(ID) / Item(ID) / Lang(ID) elements; itemID -1 means every item.
        ''' </summary>
        Public Shared Function ListLangInfo(ByVal formID As Integer, ByVal sectionID As Integer, ByVal itemID As Integer, ByVal langID As Integer, ByVal path As String) As List(Of Language_Data)
            Dim result As New List(Of Language_Data)
            Dim doc As XDocument = XDocument.Parse(File.ReadAllText(path))
            For Each form As XElement In doc.Root.Elements("Form").Where(Function(x) CInt(x.@ID) = formID)
                For Each section As XElement In form.Elements("Section").Where(Function(x) CInt(x.@ID) = sectionID)
                    For Each item As XElement In section.Elements("Item").Where(Function(x) itemID = -1 OrElse CInt(x.@ID) = itemID)
                        For Each text As XElement In item.Elements("Lang").Where(Function(x) CInt(x.@ID) = langID)
                            result.Add(New Language_Data With {.Lang = text.Value})
                        Next
                    Next
                Next
            Next
            Return result
        End Function
    End Class

End Namespace
