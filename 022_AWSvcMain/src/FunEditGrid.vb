' Parses a grid of row elements from an XML string and lets callers read each row's MAINID or copy
' its other child elements onto an object's properties by name. LoadEditGridXML fills the cached
' node list and row count, which RowMainID and LoadObject index, so it must succeed first.
' SetService supplies the shared service that every failure path uses for debug logging.
Option Explicit On 

Imports System.Xml

Public Class FunEditGrid
       Inherits CalvoBex.SysBaseCargo
	Private strErrorMsg As String
	Private oXMLGridData As XmlDocument = New XmlDocument
	Private lRowCount As Integer = 0
	Private oNodeList As XmlNodeList
	
       ''' <summary>
       ''' Returns True only when the service reports a connection. Otherwise the shared service is
       ''' left unchanged and the function returns False by default.
       ''' </summary>
       Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
		If objSvc.DB_IsConnect() Then
			G_objService = objSvc
			Return True
		End If
	End Function
	
	Public ReadOnly Property ErrorMessage() As String
		Get
			ErrorMessage = strErrorMsg
		End Get
	End Property
	
	Public ReadOnly Property RowCount() As Integer
		Get
			RowCount = lRowCount
		End Get
	End Property
	
	''' <summary>
	''' Returns -2 for an out-of-range index and -1 when the row has no MAINID element or its text
	''' fails conversion, so callers can tell the two cases apart.
	''' </summary>
	Public ReadOnly Property RowMainID(ByVal lIndex As Integer) As Integer
		Get
			If lIndex < 0 Or lIndex >= lRowCount Then
				G_objService.Sys_WriteDebug("EditGrid RowMainID", "Index超过索引!")
				RowMainID = -2
			Else
                   RowMainID = SubGridGetMainID(CType(oNodeList(lIndex), XmlElement))
			End If
		End Get
	End Property
	
	
	''' <summary>
	''' An out-of-range index is logged and the function returns False.
	''' </summary>
	Public Function LoadObject(ByVal lIndex As Integer, ByVal oObject As Object) As Boolean
		If lIndex < 0 Or lIndex >= lRowCount Then
			G_objService.Sys_WriteDebug("EditGrid LoadObject", "Index超过索引!")
		Else
			LoadObject = SubReadRowValue(oObject, oNodeList.Item(lIndex))
		End If
	End Function
	
	Public Function LoadEditGridXML(ByVal strXML As String) As Boolean
		Try
			' Clearing the resolver stops LoadXml from fetching external DTDs or entities.
			oXMLGridData.XmlResolver = Nothing
			oXMLGridData.LoadXml((strXML))
               Dim objRow As XmlElement = CType(oXMLGridData.DocumentElement, XmlElement)
			If objRow Is Nothing Then Exit Function
			' Only direct children of the root named "row" are counted; a root with three such
			' children gives RowCount 3.
			oNodeList = objRow.SelectNodes("row")
			lRowCount = oNodeList.Count
			LoadEditGridXML = True
		Catch ex As Exception
			strErrorMsg = ex.Message
			G_objService.Sys_WriteDebug("EditGrid LoadXML", ex.Message & " " & strXML)
		End Try
	End Function
	
	Private Function SubGridGetMainID(ByVal oNode As XmlElement) As Integer
           Dim oXmlNode As XmlNode = oNode.SelectSingleNode("MAINID")

           Try
			If Not oXmlNode Is Nothing Then
                   SubGridGetMainID = CInt(G_objService.SB_MyVal(oXmlNode.InnerText))
			Else
				SubGridGetMainID = -1
			End If
		Catch ex As Exception
			SubGridGetMainID = -1
		End Try
	End Function
	
	Private Function SubReadRowValue(ByVal oObject As Object, ByVal oRow As XmlNode) As Boolean
		Dim i As Integer
		Dim oXmlNode As XmlNode

		Try
			For i = 0 To oRow.ChildNodes.Count - 1
				oXmlNode = oRow.ChildNodes.Item(i)
                   ' MAINID is skipped in any letter case because RowMainID reads it separately.
                   If oXmlNode.Name.ToUpper <> "MAINID" Then
                       SubReadPropertyValue(oObject, oXmlNode.Name, oXmlNode.InnerText)
                   End If
			Next 
			SubReadRowValue = True
		Catch ex As Exception
			G_objService.Sys_WriteDebug("EditGrid SubReadRowValue", oRow.InnerXml & " " & ex.Message)
			SubReadRowValue = False
		End Try
	End Function
	
	Private Function SubReadPropertyValue(ByVal oObject As Object, ByVal strPropertyName As String, ByVal strValue As String) As Boolean
		Try
			' Each element name must match a writable property of oObject. A failure is only
			' logged and that element skipped, so the row still counts as loaded.
			CallByName(oObject, strPropertyName, CallType.Set, strValue)
			SubReadPropertyValue = True
		Catch ex As Exception
			G_objService.Sys_WriteDebug("EditGrid SubReadPropertyValue", strPropertyName & " " & ex.Message)
			SubReadPropertyValue = False
		End Try
	End Function
End Class
