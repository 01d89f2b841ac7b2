<%@ WebService Class="ContentServer.Ccav2" %>
