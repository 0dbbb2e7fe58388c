' Holds the settings of one button column: caption, column index, width, field name and the
' CtlButton it uses. The three constructors fill in different subsets, and anything not passed
' keeps its default of index -1, width 75 or an empty string.
Namespace CustomControls

Public Class ClsButtonColumn
    ''' <summary>
    ''' Stays -1 when either of the two shorter constructors is used.
    ''' </summary>
    Private m_lColIndex As Integer = -1
    Private m_lWidth As Integer = 75
    Private m_strCaption As String = ""
    Private m_ctlButton As CtlButton
    Private m_strFieldName As String = ""

	Public Property ColIndex() As Integer
		Get
			Return m_lColIndex
		End Get
		Set(ByVal Value As Integer)
			m_lColIndex = value
		End Set
	End Property

	Public Property Width() As Integer
		Get
			Return m_lWidth
		End Get
		Set(ByVal Value As Integer)
			m_lWidth = value
		End Set
	End Property

	Public Property Caption() As String
		Get
			Return m_strCaption
		End Get
		Set(ByVal Value As String)
			m_strCaption = value
		End Set
	End Property


	Public Property Button() As CtlButton
		Get
			Return m_ctlButton
		End Get
		Set(ByVal Value As CtlButton)
			m_ctlButton = value
		End Set
	End Property


	Public Property FieldName() As String
		Get
			Return m_strFieldName
		End Get
		Set(ByVal Value As String)
			m_strFieldName = value
		End Set
	End Property


	Public Sub New(ByVal strCaption As String, ByVal lColIndex As Integer, ByVal lWidth As Integer, ByVal ctlButton As CtlButton)
        ' Assigns through the properties, so any logic later added to a setter also runs during
        ' construction.
        Caption = strCaption
        ColIndex = lColIndex
        Width = lWidth
        Button = ctlButton
    End Sub

    Public Sub New(ByVal strCaption As String, ByVal ctlButton As CtlButton)
        Caption = strCaption
        Button = ctlButton
    End Sub

    Public Sub New(ByVal ctlButton As CtlButton)
        ' The caption is copied once, so later caption changes on the button are not reflected
        ' here, and passing Nothing fails on this read.
        Caption = ctlButton.Caption
        Button = ctlButton
    End Sub

End Class

End Namespace
