<%@ Page Language="C#" AutoEventWireup="false" %>
<!DOCTYPE html>
<html><head><meta name="viewport" content="width=device-width" /><title>ra_TimeOut</title></head>
<body>
<p>La sesión expiró.</p>
<a href="/LORSANIX/Radio/ra_Index2.aspx?ReturnUrl=%2fLORSANIX%2fRadio%2fra_Index.aspx">Entrar</a>
</body></html>
