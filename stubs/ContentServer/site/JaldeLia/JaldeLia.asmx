<%@ WebService Class="ContentServer.JaldeLia" %>
