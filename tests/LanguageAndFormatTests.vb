Imports pRoMiSeLanguage

Public Class LanguageAndFormatTests
    ''' <summary>
    ''' The XML is reached by climbing four folders from the test output folder into the source
    ''' tree.
    ''' </summary>
    Private ReadOnly path As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..\..\..\..\src\Resources\Language02.xml")

    ''' <summary>
    ''' Item -1 asks for every item of the section, and only each entry's text is kept, in file
    ''' order.
    ''' </summary>
    Private Function Texts(ByVal sectionID As Integer, ByVal itemID As Integer, ByVal langID As Integer) As String()
        Return pRoMiSeLanguage.pRoMiSeLanguage.ListLangInfo(10002, sectionID, itemID, langID, path).Select(Function(text) text.Lang).ToArray()
    End Function

    <Fact>
    Public Sub EverySectionThePageReadsHoldsItsTextsInBothLanguages()
        ' Sections 1 to 5 must hold these counts in both languages. No text may be blank or
        ' contain a single quote.
        Dim counts As Integer() = {10, 15, 12, 5, 6}
        For sectionID As Integer = 1 To 5
            Dim english As String() = Texts(sectionID, -1, 1)
            Dim thai As String() = Texts(sectionID, -1, 2)
            Assert.Equal(counts(sectionID - 1), english.Length)
            Assert.Equal(counts(sectionID - 1), thai.Length)
            Assert.All(english.Concat(thai), Sub(text) Assert.False(String.IsNullOrWhiteSpace(text) OrElse text.Contains("'")))
        Next
    End Sub

    <Fact>
    Public Sub ASectionComesInFileOrderAndOnlyInItsLanguage()
        Assert.Equal({"New Receipt", "Search", "Save"}, Texts(1, -1, 1).Take(3))
        Assert.Equal("บันทึก", Texts(1, -1, 2)(2))
        Assert.Equal({"Approve"}, Texts(1, 4, 1))
        ' An unknown language or section gives an empty list rather than a failure.
        Assert.Empty(Texts(1, -1, 3))
        Assert.Empty(Texts(6, -1, 1))
    End Sub

    <Fact>
    Public Sub FormatsComeFromTheDatabase()
        ' REPLACE INTO keeps a single language-9 row across runs. FormatParam must then copy both
        ' of its formats, and a fresh FormatClass's currency format must round-trip 1234.5.
        TestData.Execute("REPLACE INTO formatsetting (LangID, CurrencyFormat, MaterialQtyFormat) VALUES (9, '0.000', '0.0')")
        Dim format As New FormatClass
        Using cnn = New CDBUtil().EstablishConnection()
            Call New UtilityFunction().FormatParam(format, 9, cnn)
        End Using
        Assert.Equal("0.000", format.CurrencyFormat)
        Assert.Equal("0.0", format.MaterialQtyFormat)
        Assert.Equal(1234.5D, CDec((1234.5D).ToString(New FormatClass().CurrencyFormat)))
    End Sub
End Class
