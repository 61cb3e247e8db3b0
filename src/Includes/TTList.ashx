<%@ WebHandler Language="VB" Class="WELNONO.TTList" %>
