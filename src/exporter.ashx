<%@ WebHandler Language="C#" Class="Exporter" %>
