'评价成绩图形显示: 每行一条横向柱, 图片以 data: URI 保存在 ViewState 中, 回发后仍然显示
Public Class GDIChart
    Inherits System.Web.UI.WebControls.WebControl

    '配置(以!分隔,从1开始): 1绘图长度 2标签宽度 3背景色 4绘图区色 5标签字号 6数值字号 7文字色 8坐标轴色 9柱色 10阴影色 11柱宽 12间距
    Public Sub ShowIMGInfo(ByVal ConfigString As String, ByVal Ucf() As String, ByVal Uct() As String)
        ' Index 0 is never read. A string with fewer than 13 fields throws at C(11) or C(12).
        Dim C() As String = ConfigString.Split("!"c)
        Dim PLen As Integer = CInt(C(1)), LabW As Integer = CInt(C(2))
        Dim BarW As Integer = CInt(C(11)), BarGap As Integer = CInt(C(12))
        ' MaxV starts at 1, so the scale never divides by zero. For values 30 and 60 with PLen
        ' 300, MaxV is 60 and the bars are 150 and 300 pixels long.
        Dim MaxV As Double = 1
        Dim i As Integer
        For i = 0 To UBound(Uct)
            If Val(Uct(i)) > MaxV Then MaxV = Val(Uct(i))
        Next
        ' The 40 pixels to the right of the plot area leave room for the number written after a
        ' full-length bar.
        Dim W As Integer = LabW + PLen + 40
        ' Each row takes BarW+BarGap, plus one gap at the bottom. Three rows with BarW 20 and
        ' BarGap 10 give 100 pixels.
        Dim H As Integer = (UBound(Uct) + 1) * (BarW + BarGap) + BarGap
        Dim Bmp As New System.Drawing.Bitmap(W, H)
        Dim G As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(Bmp)
        Dim LFont As New System.Drawing.Font(System.Drawing.FontFamily.GenericSansSerif, CSng(C(5)))
        Dim VFont As New System.Drawing.Font(System.Drawing.FontFamily.GenericSansSerif, CSng(C(6)))
        Dim TxtBrush As New System.Drawing.SolidBrush(System.Drawing.ColorTranslator.FromHtml(C(7)))
        Dim BarBrush As New System.Drawing.SolidBrush(System.Drawing.ColorTranslator.FromHtml(C(9)))
        Dim ShadowBrush As New System.Drawing.SolidBrush(System.Drawing.ColorTranslator.FromHtml(C(10)))
        G.Clear(System.Drawing.ColorTranslator.FromHtml(C(3)))
        G.FillRectangle(New System.Drawing.SolidBrush(System.Drawing.ColorTranslator.FromHtml(C(4))), LabW, 0, PLen, H)
        For i = 0 To UBound(Uct)
            Dim Y As Integer = BarGap + i * (BarW + BarGap)
            Dim L As Integer = CInt(Val(Uct(i)) / MaxV * PLen)
            ' The shadow is drawn first, 2 pixels lower and 2 wider. The bar painted over it then
            ' leaves a strip showing below and to the right.
            G.FillRectangle(ShadowBrush, LabW, Y + 2, L + 2, BarW)
            G.FillRectangle(BarBrush, LabW, Y, L, BarW)
            ' Labels and values are paired by index, so Ucf needs at least as many entries as Uct.
            G.DrawString(Ucf(i), LFont, TxtBrush, 2, Y)
            G.DrawString(Val(Uct(i)).ToString(), VFont, TxtBrush, LabW + L + 4, Y)
        Next
        G.DrawLine(New System.Drawing.Pen(System.Drawing.ColorTranslator.FromHtml(C(8))), LabW, 0, LabW, H)
        Dim Ms As New System.IO.MemoryStream()
        Bmp.Save(Ms, System.Drawing.Imaging.ImageFormat.Png)
        G.Dispose()
        Bmp.Dispose()
        ViewState("Src") = "data:image/png;base64," & Convert.ToBase64String(Ms.ToArray())
        ' Width and height are kept with the image so that Render writes an img tag of the
        ' bitmap's own size.
        ViewState("W") = W
        ViewState("H") = H
    End Sub

    Protected Overrides Sub Render(ByVal writer As System.Web.UI.HtmlTextWriter)
        ' Before ShowIMGInfo has run, ViewState has no Src. CStr turns that into an empty string,
        ' so the control writes no markup.
        If CStr(ViewState("Src")) = "" Then Exit Sub
        writer.Write("<img src=""" & CStr(ViewState("Src")) & """ width=""" & CStr(ViewState("W")) & """ height=""" & CStr(ViewState("H")) & """ border=""0"" alt=""评价成绩"">")
    End Sub
End Class
