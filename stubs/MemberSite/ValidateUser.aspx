<%@ Page Language="C#" Inherits="MemberSite.ValidateUser" %>
