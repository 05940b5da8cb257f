''' <summary>
''' 各画面で共通に利用する関数群です。
''' </summary>
Public Class cls_PelnotraCommonFunction

    ''' <summary>
    ''' メッセージエリアとして、ラベルの形を角の丸い四角形にします。
    ''' </summary>
    Public Sub SetRegionToLabel(ByVal lbl As Label)
        ' Height 20 gives intR 10: each corner arc lies in a 10×10 box, so its radius is 5.
        Dim intR As Integer = lbl.Height \ 2         '・角の丸みの直径
        Dim path As New System.Drawing.Drawing2D.GraphicsPath

        ' Corners go clockwise from the top left, and the path joins consecutive arcs with
        ' straight edges.
        path.AddArc(0, 0, intR, intR, 180, 90)
        path.AddArc(lbl.Width - intR, 0, intR, intR, 270, 90)
        path.AddArc(lbl.Width - intR, lbl.Height - intR, intR, intR, 0, 90)
        path.AddArc(0, lbl.Height - intR, intR, intR, 90, 90)
        path.CloseFigure()
        lbl.Region = New Region(path)
    End Sub

End Class
