' Pairs a client event kind with a script string, both read and written through plain properties;
' until the constructor or a setter runs, the event is None and the script is empty.
Namespace CustomControls
Public Class ClsAttScript
    Private m_eClientEvent As EClientEvent = EClientEvent.None
    Private m_strScript As String = ""

	Public Property ClientEvent() As EClientEvent
		Get
			Return m_eClientEvent
		End Get
		Set(ByVal Value As EClientEvent)
			m_eClientEvent = value
		End Set
	End Property


	Public Property Script() As String
		Get
			Return m_strScript
		End Get
		Set(ByVal Value As String)
			m_strScript = value
		End Set
	End Property


	Public Sub New(ByVal eClientEvent As EClientEvent, ByVal strScript As String)
        m_strScript = strScript
        m_eClientEvent = eClientEvent
    End Sub

    ''' <summary>
    ''' Values run from 0 to 8 with None as 0, so any code that stores or compares these as integers
    ''' depends on this numbering.
    ''' </summary>
    Public Enum EClientEvent As Integer
        None = 0
        Change = 1
        Focus = 2
        Blur = 3
        Click = 4
        DblClick = 5
        KeyDown = 6
        KeyUp = 7
        KeyPress = 8
    End Enum


End Class
End Namespace
