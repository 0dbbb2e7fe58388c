' Parses an XML grid string and keeps the "row" children of its root element, then reads single
' rows either for their MAINID or by copying their child elements onto an object's properties.
' LoadEditGridXML must run before RowMainID or LoadObject. Until then RowCount is zero, so every
' index is rejected. G_objService is used for debug logging and number parsing.
Imports System.Xml


Public Class FunEditGrid
    Inherits CalvoBex.SysBaseCargo

    Dim strErrorMsg As String
    Dim oXMLGridData As New XmlDocument
    Dim lRowCount As Integer = 0
    Dim oNodeList As XmlNodeList

    ''' <summary>
    ''' The service is stored only when its database reports a connection. Otherwise the method
    ''' returns False and leaves G_objService unchanged.
    ''' </summary>
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function

    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property

    Public ReadOnly Property RowCount() As Integer
        Get
            Return lRowCount
        End Get
    End Property

    Default Public ReadOnly Property RowMainID(ByVal lIndex As Integer) As Integer
        Get
            '返回指定行的MainID
            If lIndex < 0 Or lIndex >= lRowCount Then
                G_objService.Sys_WriteDebug("EditGrid RowMainID", "Index超过索引!")
                Return -2
            End If

            Return SubGridGetMainID(oNodeList(lIndex))
        End Get

    End Property

    Public Function LoadObject(ByVal lIndex As Integer, ByVal oObject As Object) As Boolean

        If lIndex < 0 Or lIndex >= lRowCount Then
            G_objService.Sys_WriteDebug("EditGrid LoadObject", "Index超过索引!")
            Return False
        End If

        ' A property that fails to set is logged and skipped, so this returns False only when
        ' reading the row itself throws.
        Return SubReadRowValue(oObject, oNodeList(lIndex))
    End Function

    Public Function LoadEditGridXML(ByVal strXML As String) As Boolean
        Try
            oXMLGridData.LoadXml(strXML)

            Dim CurNode As XmlElement = oXMLGridData.DocumentElement
            ' Exiting here returns False and keeps the previous rows.
            If CurNode Is Nothing Then Exit Function

            ' Only direct "row" children of the root are counted, and the match is case-sensitive.
            oNodeList = CurNode.SelectNodes("row")
            lRowCount = oNodeList.Count
            Return True
        Catch ErrEx As Exception
            ' After a parse failure, the earlier row list and count remain, and the function
            ' returns False.
            strErrorMsg = ErrEx.Message
            G_objService.Sys_WriteDebug("EditGrid LoadXML", ErrEx.Message + " " + strXML)
        End Try

    End Function

    Private Function SubGridGetMainID(ByVal oNode As XmlElement) As Integer
        Dim oNode1 As XmlNode = oNode.SelectSingleNode("MAINID")
        Try
            If Not oNode1 Is Nothing Then
                Return G_objService.SB_MyVal(oNode1.InnerText)
            End If

            Return -1
        Catch ex As Exception
            Return -1
        End Try
    End Function


    Private Function SubReadRowValue(ByVal oObject As Object, ByVal oRow As XmlNode) As Boolean
        Dim i As Integer
        Dim oNode As XmlNode

        Try
            For i = 0 To oRow.ChildNodes.Count - 1
                oNode = oRow.ChildNodes(i)
                ' This comparison ignores case, but SelectSingleNode("MAINID") in SubGridGetMainID
                ' needs an exact match.
                If oNode.Name.ToUpper <> "MAINID" Then
                    SubReadPropertyValue(oObject, oNode.Name, oNode.InnerText)
                End If
            Next

            Return True
        Catch ex As Exception
            G_objService.Sys_WriteDebug("EditGrid SubReadRowValue", oRow.InnerXml + " " + ex.Message)
            Return False
        End Try
    End Function


    Private Function SubReadPropertyValue(ByVal oObject As Object, ByVal strPropertyName As String, ByVal strValue As String) As Boolean
        Try
            ' The property is found by element name at run time, and the text value is converted
            ' by the late-bound call.
            CallByName(oObject, strPropertyName, CallType.Set, strValue)
            Return True
        Catch ex As Exception
            G_objService.Sys_WriteDebug("EditGrid SubReadPropertyValue", strPropertyName + " " + ex.Message)
            Return False
        End Try
    End Function



End Class
