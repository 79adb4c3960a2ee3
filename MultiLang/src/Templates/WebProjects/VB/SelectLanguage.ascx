<%@ Control Language="VB" AutoEventWireup="false" CodeFile="SelectLanguage.ascx.vb" Inherits="SelectLanguage" %>
<asp:DropDownList ID="lstLanguages" runat="server" AutoPostBack="true" />
