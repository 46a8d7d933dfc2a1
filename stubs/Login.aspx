<%@ Page Language="C#" AutoEventWireup="false" Inherits="Stubs_Login" %>
<%-- Stand-in for the site's sign-in page, which is not part of this project: it signs in any user name. --%>
<!DOCTYPE html>
<html>
<body>
<form method="get" action="Login.aspx">User name: <input name="user" /> <input type="submit" value="Sign in" /></form>
</body>
</html>
