' Defines four placement values, top or bottom combined with left or right, numbered 0 through 3.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports CalvoBex

Namespace CustomControls

    Public Enum EEditGridToolbarPosition
        TopLeft = 0
        TopRight = 1
        BottomLeft = 2
        BottomRight = 3
    End Enum

End Namespace
