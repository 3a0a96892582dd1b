<%-- Stand-in for the larger program's sign-in, which is not here: it gives each session the hospital
     code Session("HoCode") from the appSettings key HoCode in Web.config. --%>
<%@ Application Language="VB" %>
<script runat="server">
    Sub Session_Start(ByVal sender As Object, ByVal e As EventArgs)
        Session("HoCode") = System.Configuration.ConfigurationManager.AppSettings("HoCode")
    End Sub
</script>
