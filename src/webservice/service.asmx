<%@ WebService Class="TIMSSSSO.Web.webservice.service" %>
