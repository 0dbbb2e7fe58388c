' Wraps export helpers behind one object. SetService puts a connected server into the shared
' G_objService, which the helpers read, so it must succeed before any export call. GetOBL, ExU8
' and ExTax each return their helper's string output and pass strFileName along with it. FileName
' then exposes strFileName to the caller.
Imports CalvoBex.SysServer
Imports ADODB
Imports AWSvcMain.SvcMTChargeCodeType
Imports AWSvcMain.SvcCBWholeBill
Imports AWSvcMain.SvcCBPartBill
Imports CalvoBex
Imports CalvoBex.SysConst

Public Class SysEDI

    Private strErrorMsg As String       'Error Description
    Private strFileName As String       'Result File's Name

    Sub New()
        strFileName = ""
    End Sub

    ''' <summary>
    ''' Only a connected server replaces G_objService. When this returns False, the previously
    ''' stored service stays in place, and later exports go on using it.
    ''' </summary>
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function

    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property

    Public ReadOnly Property FileName() As String
        Get
            FileName = strFileName
        End Get
    End Property

    ''' <summary>
    ''' strHBLIDs and lHBLType are accepted but not passed on. The result depends only on lType,
    ''' strOBLIDs and whatever GetAPCXML writes through strFileName.
    ''' </summary>
    Public Function GetOBL(ByVal lType As Long, ByVal strOBLIDs As String, Optional ByVal strHBLIDs As String = "", Optional ByVal lHBLType As Long = 0) As String

        'Get Booking InstructionSet by OBLIDs or HBLIDs
        Dim oOBL As New SvcCBWholeBill

        oOBL.SetService(G_objService)
        GetOBL = GetAPCXML(lType, strOBLIDs, strFileName)

    End Function

    Public Function ExU8(ByVal lType As Integer, ByVal strAttSQL As String, ByVal strDepNo As String, ByVal lBPType As Integer) As String
        ExU8 = ExU8_oughtreceive(strAttSQL, strDepNo, lBPType, strFileName)
    End Function

    Public Function ExTax(ByVal strAccountIDs As String) As String
        ExTax = ExToTax(strAccountIDs, strFileName)
    End Function

End Class
