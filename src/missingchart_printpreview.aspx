<%@ Page Language="vb" AutoEventWireup="false" CodeBehind="missingchart_printpreview.aspx.vb" Inherits="MRD_missingchart_printpreview" %>
<!DOCTYPE html>
<html>
<head id="Head1" runat="server">
    <title>Print Preview</title>
    <style>
        .TableHead, .TableData { font: 12px Arial; padding: 2px; }
        .TableHead { border-bottom: 1px solid gray; }
    </style>
</head>
<body>
    <form id="frmPrintPreview" runat="server">
        <span id="spTitle" runat="server"></span>
        <img id="imgPrint" runat="server" alt="Print" title="Print" onclick="window.print();" />
        <div id="divPeriod" runat="server">
            <span id="lblInvgstTo" runat="server">From</span> <input type="text" id="txtFrom" runat="server" />
            <span id="lblTo" runat="server">To</span> <input type="text" id="txtTo" runat="server" />
            <input type="button" id="btSort" runat="server" value="Sort" />
        </div>
        <div id="PrintAreaDiv" runat="server"></div>
        <input type="hidden" id="hidFdte" runat="server" />
        <input type="hidden" id="hidTdte" runat="server" />
        <input type="hidden" id="hidOpnKey" runat="server" />
    </form>
</body>
</html>
