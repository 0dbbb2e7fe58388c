Imports System
Imports System.Web
Imports System.Web.UI
Imports System.Xml.Xsl
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports WelraVio.CustomControls
Imports LanleTec
Imports System.Xml.Serialization
Imports Fennoza.AWFinMain
''' <summary>
''' Fee-matching check page whose public fields hold a source type, bill and main record IDs, an
''' account ID and an SQL string, all starting at 0 or empty; its load handler runs no code.
''' </summary>
Public Class BMSFeeMatchCheck : Inherits WelraVio.SysPageBase
    Public lFromType As Int32
    Public lOBLID, lHBLID, lTruckBillID, lInMainID, lOutMainID As Int32
    Public strAttSQL As String = ""
    Public lAccountID As Int32
    Private Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load

    End Sub
    Private Function ChangeText(ByVal txtText As String) As Boolean

    End Function
End Class
