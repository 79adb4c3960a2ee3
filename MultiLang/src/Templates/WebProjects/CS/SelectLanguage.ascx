<%@ Control Language="C#" AutoEventWireup="false" CodeFile="SelectLanguage.ascx.cs" Inherits="SelectLanguage" %>
<asp:DropDownList ID="lstLanguages" runat="server" AutoPostBack="true" />
