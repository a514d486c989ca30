<%@ Control Language="VB" %>
<div id="divAlert" style="display: none;"></div>
