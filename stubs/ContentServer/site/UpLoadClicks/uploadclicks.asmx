<%@ WebService Class="ContentServer.UploadClicks" %>
