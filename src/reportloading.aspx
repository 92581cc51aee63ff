<%@ Page Language="vb" %>
<!DOCTYPE html>
<html><head><title>Report</title></head>
<body>Your report is being prepared, please wait...</body></html>
