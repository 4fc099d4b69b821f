<%@ Page Language="C#" %>
<!DOCTYPE html>
<html>
<head><title>Access denied</title></head>
<body>
    <p>This screen needs the "PS Auditing" security administrator role.</p>
</body>
</html>
