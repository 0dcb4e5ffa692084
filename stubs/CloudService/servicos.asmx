<%@ WebService Language="VB" Class="CloudService.Servicos, CloudService" %>
