<%@ Control Language="VB" AutoEventWireup="false" Inherits="controles_general_bocadillo" %>
<div class="bocadillo" onclick="ocultar_bocadillo()" style="display:none;position:absolute;z-index:10;max-width:320px;background:#ffc;border:1px solid #996;padding:4px"></div>
