<%@ Page ContentType="text/html; charset=utf-8" %>
<%@ Register TagPrefix="custom" Namespace="custom_text" Assembly="customtext" %>
<%@ Register TagPrefix="custom" Namespace="custom_number_text" Assembly="customnumbertext" %>
<%@ Register TagPrefix="custom" Namespace="custom_label" Assembly="customlabel" %>
<%@ Register TagPrefix="custom" Namespace="custom_number2_text" Assembly="customnumber2text" %>
<%@ Register TagPrefix="custom" Namespace="custom_string_text" Assembly="customstringtext" %>
<%@ Register TagPrefix="custom" Namespace="custom_date_text" Assembly="customdatetext" %>
<!DOCTYPE html>
<html>
<head><title>Custom controls</title></head>
<body>
<form runat="server">
<p><custom:customLabel runat=server Text="customLabel (Aligen=center)" Aligen="center" Width="400px"></custom:customLabel></p>
<p>customText (ImeMode=active, Aligen=center): <custom:customText runat=server ImeMode="active" Aligen="center"></custom:customText></p>
<p>customNumberText: <custom:customNumberText runat=server></custom:customNumberText></p>
<p>customNumber2Text: <custom:customNumber2Text runat=server></custom:customNumber2Text></p>
<p>customStringText (Aligen=right): <custom:customStringText runat=server Aligen="right"></custom:customStringText></p>
<p>customDateText: <custom:customDateText runat=server></custom:customDateText></p>
</form>
</body>
</html>
