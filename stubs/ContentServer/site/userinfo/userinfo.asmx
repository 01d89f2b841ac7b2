<%@ WebService Class="ContentServer.UserInfo" %>
