''' <summary>
''' Stand-in for Microsoft.VisualBasic.PowerPacks, which is not to be had here: only the members
''' that Form1 uses. OvalShape keeps its fill; nothing is drawn.
''' </summary>
Namespace Global.Microsoft.VisualBasic.PowerPacks

    Public Enum FillStyle
        Transparent = 0
        Solid = 1
    End Enum

    Public Class OvalShape
        Public Visible As Boolean = True
        Public FillColor As System.Drawing.Color
        Public FillStyle As FillStyle = FillStyle.Transparent
    End Class

End Namespace
