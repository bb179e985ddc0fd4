<%@ Page Language="C#" %>
<%@ Register Assembly="EvbevioWebUIWebControls" Namespace="Evbevio.Web.UI.WebControls" TagPrefix="ev" %>
<!DOCTYPE html>
<html>
<head>
    <title>Evbevio video players</title>
</head>
<body>
    <h1>Iframe player, enclosed in its div</h1>
    <ev:YTIFrameEaze ID="IFramePlayer" runat="server" VideoId="M7lc1UVf-VE" Theme="Light" PlayList="M7lc1UVf-VE"
        BorderRadius="8px" Shadow="4px 4px 10px #888888" />
    <h1>Flash object player, bare, at 4:3</h1>
    <ev:YTObjectEaze ID="ObjectPlayer" runat="server" VideoId="M7lc1UVf-VE" EncloseInDiv="false" Aspect="R4_3"
        Width="480px" AllowFullScreen="No" StartTime="30" />
</body>
</html>
