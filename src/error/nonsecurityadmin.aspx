<%@ Page Language="vb" %>
<!DOCTYPE html>
<html><head><title>Access Denied</title></head>
<body>You are not a Security Administrator for this area, so you cannot open this screen.</body></html>
