<%@ Application Language="C#" Inherits="ObneNia.Global" %>
