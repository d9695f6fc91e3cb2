<%@ WebService Class="samm_controles.firma" %>
