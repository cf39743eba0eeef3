<%@ Page Inherits="Login.StandInLogin" %>
<!-- Stand-in for the site's sign-in service: it signs in the name it is given. -->
<form method="get">User name <input name="user" /> <input type="submit" value="Sign in" /></form>
