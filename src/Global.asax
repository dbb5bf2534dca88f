<%@ Application Language="C#" Inherits="TIMSSSSO.Web.Global" %>
