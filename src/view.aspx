<%@ Page AutoEventWireup="false" Inherits="MediaPlayer_Media_View" %>
<!DOCTYPE html>
<html>
<body>
    <form id="form1" runat="server">
        <div id="MediaFileName" runat="server"></div>
        <div id="mediaplayer" runat="server"></div>
    </form>
</body>
</html>
