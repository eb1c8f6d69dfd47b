<%@ Control Language="VB" AutoEventWireup="false" CodeBehind="Menu.ascx.vb" Inherits="UserControl_Menu" %>
<div class="menu"><b>Inventory</b> | <a href="../logout.aspx">Log out</a></div>
