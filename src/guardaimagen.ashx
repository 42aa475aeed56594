<%@ WebHandler Language="VB" CodeBehind="guardaimagen.ashx.vb" Class="guardaimagen" %>
