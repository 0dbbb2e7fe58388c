' Server control that renders a client-side JavaScript tree as a script include, a container div
' and generated script that builds the nodes. Nodes come from one of two sources. When TreeType is
' positive, InitTree reads SysMenuTree rows of that type and filters them by privilege bits.
' Otherwise, the script accumulated by AddTreeNode calls is used. InitTree relies on the service
' object fetched in OnInit, so database mode depends on OnInit having run before Render.
Imports System.Web
Imports CalvoBex.SysServer

Namespace CustomControls
    Public Class CtlTree
        Inherits Web.UI.WebControls.WebControl
        Implements Web.UI.INamingContainer

        ''' <summary>
        ''' Page-level service obtained in OnInit; InitTree uses it for the query, trimming, Base64
        ''' encoding and privilege lookups.
        ''' </summary>
        dim G_oSvc as CalvoBex.SysServer=Nothing

        Protected Overrides Sub OnInit(e As EventArgs)
            MyBase.OnInit(e)
            Call G_GetPageSvc(Page, G_oSvc)
        end sub

        ''' <summary>
        ''' The default of -1 keeps the control in manual mode; only a value above zero switches
        ''' Render to the database-driven InitTree.
        ''' </summary>
        Dim m_lTreeType as Integer=-1

        Public Property TreeType() As Integer
            Get
                Return m_lTreeType
            End Get
            Set(ByVal value As Integer)
                m_lTreeType = value
            End Set
        End Property

        ''' <summary>
        ''' Script lines appended by AddTreeNode, emitted by Render only when TreeType is not
        ''' positive.
        ''' </summary>
        Dim strTreeScript as String=""
        ''' <summary>
        ''' An empty father key attaches the node to the root. Otherwise the parent is looked up in
        ''' tree.nodes when the script runs, so a parent must be added before its children. Always
        ''' returns True.
        ''' </summary>
        Public Function AddTreeNode(ByVal strKeyNo As String, ByVal strFatherNo As String, ByVal strCaption As String, ByVal strIMG As String, ByVal strExeName As String, ByVal strURL As String) As Boolean
            If Len(strFatherNo) > 0 Then
                strTreeScript &= "oFather=tree.nodes['" & JsStr(strFatherNo) & "'];" & ControlChars.CrLf
            Else
                strTreeScript &= "oFather=oRoot;" & ControlChars.CrLf
            End If
            strTreeScript &= "tree.add(oFather,'last','" & JsStr(strCaption) & "','" & JsStr(strKeyNo) & "','" & JsStr(strIMG) & "','" & JsStr(strExeName) & "','" & JsStr(strURL) & "');" & ControlChars.CrLf
            Return True
        End Function

        ''' <summary>
        ''' Escapes values so they can sit inside the single-quoted JavaScript literals built by
        ''' AddTreeNode and InitTree.
        ''' </summary>
        Private Shared Function JsStr(ByVal value As String) As String
            Return HttpUtility.JavaScriptStringEncode(value)
        End Function

        Protected Overrides Sub Render(ByVal output As System.Web.UI.HtmlTextWriter)
            Dim strScript As String = ""

            strScript &= "<script src='../SysBase/JScript/CtlTree/MyTree.js' src='MyTree.js'></script>" & ControlChars.CrLf

            strScript &= "<div nowrap='true' id='divTree'></div>" & ControlChars.CrLf

            strScript &= "<script>" & ControlChars.CrLf
            strScript &= "var icons=new alai_imagelist();" & ControlChars.CrLf
            strScript &= "icons.path = '../SysBase/JScript/CtlTree/images/';" & ControlChars.CrLf
            strScript &= "icons.type = 'gif';" & ControlChars.CrLf
            strScript &= "icons.add('SysFolder.gif', 'default');" & ControlChars.CrLf
            strScript &= "icons.add('SysExpand.gif','expand');" & ControlChars.CrLf
            strScript &= "icons.add('SysCollapse.gif', 'collapse');" & ControlChars.CrLf
            strScript &= "" & ControlChars.CrLf
            strScript &= "" & ControlChars.CrLf
            strScript &= "" & ControlChars.CrLf
            strScript &= "" & ControlChars.CrLf
            strScript &= "var tree=new alai_tree(icons,18,divTree)" & ControlChars.CrLf
            strScript &= "var oRoot=tree.root;" & ControlChars.CrLf
            strScript &= "var oFather;" & ControlChars.CrLf

            ' A positive TreeType makes Render ignore any nodes added through AddTreeNode.
            If m_lTreeType > 0 Then
                strScript &= InitTree() & ControlChars.CrLf
            Else
                strScript &= strTreeScript & ControlChars.CrLf
            End If
            strScript &= "tree.expandAll(true);" & ControlChars.CrLf

            strScript &= "" & ControlChars.CrLf
            strScript &= "</script>" & ControlChars.CrLf

            output.Write(strScript)
        End Sub


        Private Function InitTree() As String
            Dim strScript As String = ""

            Dim strSQL As String
            ' Sorting by SubLevel first places parent rows ahead of deeper rows, which the
            ' tree.nodes lookup for oFather needs.
            strSQL = "Select * From SysMenuTree Where ValidFlag=1 And ItemMstType=" & m_lTreeType & " Order By SubLevel,OrderIndex"
            Dim patDS As DataTable
            patDS = G_oSvc.DB_ExecSelectSQLTable(strSQL, False)
            Dim i As Integer
            For i = 0 To patDS.Rows.Count - 1
                If G_oSvc.SB_MyTrim(patDS.Rows(i)("SubLevel")) > 1 Then
                    ' Node keys are prefixed with 'T' here and in tree.add below, so FatherNo must
                    ' be prefixed the same way to find its parent.
                    strScript &= "oFather=tree.nodes['T" & JsStr(G_oSvc.SB_MyTrim(patDS.Rows(i)("FatherNo"))) & "'];" & ControlChars.CrLf
                Else
                    strScript &= "oFather=oRoot;" & ControlChars.CrLf
                End If

                Dim strURL As String = G_oSvc.SB_MyTrim(patDS.Rows(i)("ItemURL"))

                Dim strAttSQL As String = G_oSvc.SB_MyTrim(patDS.Rows(i)("AttSQL"))
                ' A non-empty AttSQL is Base64-encoded into a SysAttSQL query parameter. For
                ' example, 'List.aspx?id=3' gets '&SysAttSQL=…', while 'List.aspx' gets
                ' '?SysAttSQL=…'.
                If strAttSQL.Length > 0 Then
                    If strURL.IndexOf("?") > 0 Then
                        strURL &= "&SysAttSQL=" & G_oSvc.SB_Base64Encode(strAttSQL)
                    Else
                        strURL &= "?SysAttSQL=" & G_oSvc.SB_Base64Encode(strAttSQL)
                    End If
                End If

                Dim lPvValIndex As Integer = CInt(G_oSvc.SB_MyVal(patDS.Rows(i)("PvValIndex")))
                Dim lPvBitIndex As Integer = CInt(G_oSvc.SB_MyVal(patDS.Rows(i)("PvBitIndex")))
                Dim blnVersionValidFlag As Boolean = True
                ' A row with PvValIndex above zero is shown only if bit PvBitIndex of that
                ' privilege value is set. For example, bit 3 gives mask 8: value 12 passes, and
                ' value 4 hides the item. A PvValIndex of zero always shows the row.
                If lPvValIndex > 0 And (G_oSvc.PV_GetPreviligeValue(lPvValIndex) And CLng(2 ^ lPvBitIndex)) = 0 Then
                    blnVersionValidFlag = False
                End If

                If blnVersionValidFlag Then
                    strScript &= "tree.add(oFather,'last','" & JsStr(G_oSvc.SB_MyTrim(patDS.Rows(i)("ItemName"))) & "','T" & JsStr(G_oSvc.SB_MyTrim(patDS.Rows(i)("TreeItemNo"))) & "','" & JsStr(G_oSvc.SB_MyTrim(patDS.Rows(i)("ItemIMG"))) & "','" & JsStr(G_oSvc.SB_MyTrim(patDS.Rows(i)("ExeName"))) & "','" & JsStr(strURL) & "');" & ControlChars.CrLf
                End If
            Next
            Return strScript
        End Function


    End Class

End Namespace
