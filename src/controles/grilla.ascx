<%@ Control Language="VB" AutoEventWireup="false" Inherits="samm_controles.controles_grilla" %>
<asp:GridView ID="grd_datos" runat="server" AutoGenerateColumns="true" DataKeyNames="id" CssClass="grilla" SelectedRowStyle-BackColor="#CCDDEE" EmptyDataText="-">
    <Columns>
        <asp:CommandField ShowSelectButton="true" SelectText="Elegir" />
    </Columns>
</asp:GridView>
