' Extends the inherited custom document class with methods that each load one record by ID, set
' one status flag along with the current time and the logged-in user's number, and then save it.
' Every such method follows the same load, modify, save order. Each returns False if the load or
' save fails and leaves a message in strErrorMsg, which callers read through ErrorMessage.
' GetcusCode is separate: it builds a time-based code string and does not touch the record.
Imports CalvoBex
Imports System.Math
Imports LanleTec
Public Class SvcOrderCustomDoc
    Inherits LanleTec.SvcOrderCustomDoc
    ''' <summary>
    ''' Holds the message from the most recent failed call. It is not cleared on success, so it
    ''' means something only after a method has returned False.
    ''' </summary>
    Private strErrorMsg As String

    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property
    ''' <summary>
    ''' 更改委托状态
    ''' </summary>
    ''' <param name="lMyOrderCustomDocID"></param>
    ''' <param name="lMyCommitFlag"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ChangeCommitFlag(ByVal lMyOrderCustomDocID As Integer, ByVal lMyCommitFlag As Integer) As Boolean
        ' The record has to load before any field changes. If the load fails, nothing is modified
        ' or saved.
        If LoadFromDB(lMyOrderCustomDocID) = False Then
            strErrorMsg = "数据加载出错！"
            Return False
        End If
        Me.CommitDate = Now()
        Me.CommitFlag = lMyCommitFlag
        ' The person number comes from the login parameter held by G_objService, so the stamp
        ' reflects whoever is logged in when the call runs.
        Me.CommitPersonNo = G_objService.LG_GetParaStr(MyLoginParaIndex存储登录号stLoginNo)
        ' If the save fails, the fields set above stay changed in memory, so the instance no
        ' longer matches the stored record.
        If SaveToDB() = False Then
            strErrorMsg = "数据保存出错！"
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' 更改回单状态
    ''' </summary>
    ''' <param name="lMyOrderCustomDocID"></param>
    ''' <param name="lMyReturnFlag"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ChangeReturnFlag(ByVal lMyOrderCustomDocID As Integer, ByVal lMyReturnFlag As Integer) As Boolean
        If LoadFromDB(lMyOrderCustomDocID) = False Then
            strErrorMsg = "数据加载出错！"
            Return False
        End If
        Me.ReturnDate = Now()
        Me.ReturnFlag = lMyReturnFlag
        Me.ReturnPersonNo = G_objService.LG_GetParaStr(MyLoginParaIndex存储登录号stLoginNo)
        If SaveToDB() = False Then
            strErrorMsg = "数据保存出错！"
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' 更改收结状态
    ''' </summary>
    ''' <param name="lMyOrderCustomDocID"></param>
    ''' <param name="lMyOverFlag"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ChangeOverFlag(ByVal lMyOrderCustomDocID As Integer, ByVal lMyOverFlag As Integer) As Boolean
        If LoadFromDB(lMyOrderCustomDocID) = False Then
            strErrorMsg = "数据加载出错！"
            Return False
        End If
        Me.OverDate = Now()
        Me.OverFlag = lMyOverFlag
        Me.OverPersonNo = G_objService.LG_GetParaStr(MyLoginParaIndex存储登录号stLoginNo)
        If SaveToDB() = False Then
            strErrorMsg = "数据保存出错！"
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' 更改排艇状态
    ''' </summary>
    ''' <param name="lMyOrderCustomDocID"></param>
    ''' <param name="lMyGrantFlag"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ChangeGrantFlag(ByVal lMyOrderCustomDocID As Integer, ByVal lMyGrantFlag As Integer) As Boolean
        If LoadFromDB(lMyOrderCustomDocID) = False Then
            strErrorMsg = "数据加载出错！"
            Return False
        End If
        Me.GrantDate = Now()
        Me.GrantFlag = lMyGrantFlag
        Me.GrantPersonNo = G_objService.LG_GetParaStr(MyLoginParaIndex存储登录号stLoginNo)
        If SaveToDB() = False Then
            strErrorMsg = "数据保存出错！"
            Return False
        End If
        Return True
    End Function

    Function GetcusCode() As String
        Dim lcusCode As String = ""
        lcusCode = lcusCode & "DOC"
        ' The result is "DOC" followed by 14 digits in yyyyMMddHHmmss order, so 17 characters in
        ' all. Two calls within the same second return the same code.
        lcusCode = lcusCode & Format(Now(), "yyyyMMddHHmmss")
        Return lcusCode
    End Function

    Function ChangRefund(ByVal lMyOrderCustomDocID As Integer) As Boolean
        If LoadFromDB(lMyOrderCustomDocID) = False Then
            strErrorMsg = "数据加载出错！"
            Return False
        End If
        ' Unlike ChangeOverFlag, the value is fixed to enumOverFlag.Refund rather than passed in.
        ' The person and date are stamped the same way.
        Me.OverFlag = enumOverFlag.Refund
        Me.OverPersonNo = G_objService.LG_GetParaStr(MyLoginParaIndex存储登录号stLoginNo)
        Me.OverDate = Now()

        If SaveToDB() = False Then
            strErrorMsg = "数据保存出错！"
            Return False
        End If
        Return True
    End Function

End Class
