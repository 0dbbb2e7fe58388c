' Connects a business system to a WeChat official account through the Senparc SDK. It looks up a
' configured account row and keeps that account's access token and JS-API ticket fresh. It also
' downloads media into picture records, syncs the follower list into WXMTUser, finds the current
' web user through OAuth, and sends text and template messages. Database access goes through
' G_objService, which SetService installs. SubLoadAppData loads the account row into the
' per-instance oApp cache, and every method that calls the WeChat API first goes through
' WXSysAccessToken so that cache is filled and refreshed. Caught failures are logged with
' Sys_WriteDebug or stored for ErrorMessage, and the caller sees -1, an empty string or False.
Imports CalvoBex
Imports AWSvcMain
Imports ADODB

Imports Senparc.Weixin.MP
Imports Senparc.Weixin.MP.AdvancedAPIs
Imports Senparc.Weixin.MP.CommonAPIs

Public Class WXMain
    Inherits SysBaseCargo

    Private lObjStatus As SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Holds the message of the last failure from the download, sync and send methods. It is not
    ''' cleared on success, so ErrorMessage can show an old error.
    ''' </summary>
    Private strErrorMsg As String

    ''' <summary>
    ''' Cache of one account row, filled by SubLoadAppData and updated by SubMakeAccessToken. Token,
    ''' ticket and OAuth calls all read AppID, AppSecret and the token fields from here.
    ''' </summary>
    Private oApp As WXMTCustomer

    Public Sub New()
        oApp = New WXMTCustomer
    End Sub

    ''' <summary>
    ''' Installs the shared service only when its database is connected. On False the previous
    ''' G_objService stays in place, and every database-using method here depends on it.
    ''' </summary>
    Public Function SetService(objSvc As SysServer) As Boolean
        If objSvc.DB_IsConnect = True Then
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

    ''' <summary>
    ''' Finds the active account row that matches company number, app type and token exactly. A
    ''' missing row and any exception both give -1, so callers must treat -1 as "no account".
    ''' </summary>
    Public Function WXSysCustomerID(strCompanyNo As String, lAppType As Integer, strToken As String) As Integer
        Try
            Dim rs As Recordset
            Dim strSQL As String

            strSQL = "Select WXCustomerID From WXMTCustomer Where ValidFlag=1 And CustomerNo='" & Replace(strCompanyNo, "'", "''") & "' And AppType=" & lAppType & " And AppToken='" & Replace(strToken, "'", "''") & "'"
            rs = G_objService.DB_ExecSelectSQL(strSQL, False)
            If rs.EOF = False Then
                WXSysCustomerID = G_objService.SB_MyVal(rs.Fields("WXCustomerID").Value)
            Else
                WXSysCustomerID = -1
            End If
        Catch oError As Exception
            G_objService.Sys_WriteDebug("WXSysCustomerID", oError.Message)
            WXSysCustomerID = -1
        End Try
    End Function

    Public Function WXSysAccessToken(lWXCustomerID As Integer) As String
        Try
            Call SubLoadAppData(lWXCustomerID)
            ' The access token is treated as stale after 60 whole minutes. A token stamped at
            ' 10:00 is reused at 11:00 (difference 60) and refreshed at 11:01 (difference 61).
            If DateDiff(DateInterval.Minute, oApp.AppAccessTokenTime, Now) > 60 Then
                Call SubMakeAccessToken(lWXCustomerID, oApp.AppID, oApp.AppSecret)
            End If
            WXSysAccessToken = oApp.AppAccessToken
        Catch oError As Exception
            G_objService.Sys_WriteDebug("WXSysAccessToken", oError.Message)
            WXSysAccessToken = ""
        End Try
    End Function

    Public Function WXSysJSTicket(lWXCustomerID As Integer) As String
        Try
            Call SubLoadAppData(lWXCustomerID)
            ' The check uses the access-token time, not AppJSTicketTime. This works because
            ' SubMakeAccessToken renews token and ticket together and stamps both times at once.
            If DateDiff(DateInterval.Minute, oApp.AppAccessTokenTime, Now) > 60 Then
                Call SubMakeAccessToken(lWXCustomerID, oApp.AppID, oApp.AppSecret)
            End If
            WXSysJSTicket = oApp.AppJSTicket
        Catch oError As Exception
            G_objService.Sys_WriteDebug("WXSysJSTicket", oError.Message)
            WXSysJSTicket = ""
        End Try
    End Function

    ''' <summary>
    ''' Downloads into the folder given by system value 10210 and then saves the picture record. The
    ''' folder string is joined directly to the file name, so it must end with a path separator.
    ''' oPic is assigned to a SvcOrderPic, so it must be one. On a failed download the record is
    ''' neither changed nor saved.
    ''' </summary>
    Public Function WXDownPhoto(lWXCustomerID As Integer, strWXPicID As String, oPic As Object) As Boolean
        Dim oPhoto As SvcOrderPic
        Dim strFileName As String
        Dim lPicSize As Integer

        oPhoto = oPic
        strFileName = WXMakePicFileName(".jpg")
        lPicSize = 0

        If Me.WXDownPhoto(lWXCustomerID, strWXPicID, G_objService.DB_GetSystemValue(10210) & strFileName, lPicSize) = True Then
            ' Both fields get only the bare file name; the folder is applied through system value
            ' 10210, not stored with the picture.
            oPhoto.PicFileName = strFileName
            oPhoto.PicPath = strFileName
            oPhoto.PicFromType = 2
            oPhoto.MakingDate = Now
            oPhoto.PicSize = lPicSize
            Call oPhoto.SaveToDB()
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Writes the WeChat media item to strPath and reports its size in kilobytes through lPicSize.
    ''' FileMode.Create overwrites any file already at that path.
    ''' </summary>
    Public Function WXDownPhoto(lWXCustomerID As Integer, strWXPicID As String, strPath As String, ByRef lPicSize As Integer) As Boolean
        Try
            Dim strWXAccessToken As String
            Dim stream As IO.FileStream

            strWXAccessToken = WXSysAccessToken(lWXCustomerID)

            stream = New IO.FileStream(strPath, IO.FileMode.Create)

            Try
                MediaApi.Get(strWXAccessToken, strWXPicID, stream)
                ' Length / 1024 is a Double that is rounded to even when stored in the Integer.
                ' For example, 1536 bytes gives 1.5, which becomes 2 KB, and 2560 bytes gives 2.5,
                ' which also becomes 2 KB.
                lPicSize = stream.Length / 1024
            Finally
                ' Closing in Finally releases the file handle even when the download throws. The
                ' outer Catch then records the error and returns False.
                stream.Close()
            End Try
            Return True
        Catch oError As Exception
            G_objService.Sys_WriteDebug("WXDownPhoto", oError.Message)
            strErrorMsg = oError.Message
            Return False
        End Try
    End Function

    ''' <summary>
    ''' One shared generator, locked on each use because Random is not safe for concurrent calls.
    ''' Separate instances created close together could also repeat the same sequence.
    ''' </summary>
    Private Shared ReadOnly rdmShared As New Random

    ''' <summary>
    ''' Builds a name from the time to the second plus a random number from 0 to 998, padded to
    ''' three digits. If the argument starts with "." it is treated as an extension and "WX" is put
    ''' in front, for example ".jpg" with 7 gives WX + 12 time digits + "_007.jpg". Otherwise the
    ''' argument is added after a further underscore. Two names made in the same second differ only
    ''' in the random part.
    ''' </summary>
    Public Function WXMakePicFileName(strInitName As String) As String
        Dim intRde As Integer
        SyncLock rdmShared
            intRde = rdmShared.Next(0, 999)
        End SyncLock
        Dim strNo As String = "WX"
        Dim strPicName As String = ""

        If Left(strInitName, 1) = "." Then
            strPicName = strNo & Format(Now, "yyMMddHHmmss") & "_" & Format(intRde, "000") & strInitName
        Else
            strPicName = Format(Now, "yyMMddHHmmss") & "_" & Format(intRde, "000") & "_" & strInitName
        End If

        Return strPicName

    End Function

    ''' <summary>
    ''' Fetches a new access token and JS-API ticket and stores them both in oApp and in the account
    ''' row. The cache is stamped with local Now, while the row uses the database server's
    ''' GetDate().
    ''' </summary>
    Private Sub SubMakeAccessToken(lWXCustomerID As Integer, strAppId As String, strAppSecret As String)

        Dim strAccessToken, strJSTickeT, strSQL As String

        strAccessToken = CommonApi.GetToken(strAppId, strAppSecret).access_token
        strJSTickeT = AccessTokenContainer.TryGetJsApiTicket(strAppId, strAppSecret)
        oApp.AppAccessToken = strAccessToken
        oApp.AppAccessTokenTime = Now
        oApp.AppJSTicket = strJSTickeT
        oApp.AppJSTicketTime = Now

        strSQL = "Update WXMTCustomer Set AppAccessToken='" & Replace(strAccessToken, "'", "''") & "',AppJSTicket='" & Replace(strJSTickeT, "'", "''") & "',AppAccessTokenTime=GetDate(),AppJSTicketTime=GetDate()" &
            " Where WXCustomerID=" & lWXCustomerID

        G_objService.DB_ExecUpdateSQL(strSQL, False)

    End Sub

    ''' <summary>
    ''' Copies every account field into oApp. If no row matches, nothing is overwritten and oApp
    ''' keeps whatever it held before. Database errors are not caught here and reach the calling
    ''' method's handler.
    ''' </summary>
    Private Sub SubLoadAppData(lWXCustomerID As Integer)
        Dim strSQL As String
        Dim rs As Recordset
        strSQL = "Select * From WXMTCustomer Where WXCustomerID=" & lWXCustomerID
        rs = G_objService.DB_ExecSelectSQL(strSQL, False)
        If rs.EOF = False Then
            oApp.AppID = G_objService.SB_MyTrim(rs.Fields("AppID").Value)
            oApp.AppSecret = G_objService.SB_MyTrim(rs.Fields("AppSecret").Value)
            oApp.AppToken = G_objService.SB_MyTrim(rs.Fields("AppToken").Value)
            oApp.AppEncodingAESKey = G_objService.SB_MyTrim(rs.Fields("AppEncodingAESKey").Value)
            oApp.AppType = G_objService.SB_MyVal(rs.Fields("AppType").Value)
            oApp.AppAccessToken = G_objService.SB_MyTrim(rs.Fields("AppAccessToken").Value)
            oApp.AppAccessTokenTime = G_objService.DB_MyDate(rs.Fields("AppAccessTokenTime").Value)
            oApp.AppJSTicket = G_objService.SB_MyTrim(rs.Fields("AppJSTicket").Value)
            oApp.AppJSTicketTime = G_objService.DB_MyDate(rs.Fields("AppJSTicketTime").Value)
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the follower table. Every WXMTUser row is first set to ValidFlag=0, and then each
    ''' follower returned by the API is upserted with ValidFlag=1, so rows left at 0 are users no
    ''' longer listed. If an exception occurs midway, the rows processed so far are updated and the
    ''' rest stay at 0.
    ''' </summary>
    Public Function WXGetAllUser(lWXCustomerID As Integer) As Boolean
        Dim lSex As Integer = 0
        Dim strOpenID, strNickName, strCity, strCountry, strHeadImgUrl, strProvince, strLanguage As String
        Dim lSubScribeTime As Long

        Dim oUser As New WXMTUser
        oUser.SetService(G_objService)

        Try
            Dim strAccess_Token As String
            Dim openIdResult As Senparc.Weixin.MP.AdvancedAPIs.User.OpenIdResultJson

            strAccess_Token = WXSysAccessToken(lWXCustomerID)

            ' An empty next-openid requests the first batch. Later batches are requested with
            ' the next-openid of the previous one until an empty batch is returned.
            openIdResult = Senparc.Weixin.MP.AdvancedAPIs.UserApi.Get(strAccess_Token, "")

            Dim lIndex As Integer = 0
            Dim strUserID As String = ""
            Dim userInfo As Senparc.Weixin.MP.AdvancedAPIs.User.UserInfoJson

            Dim rs As Recordset

            ' This update has no account filter, so rows of every account are marked invalid, not
            ' just lWXCustomerID's.
            G_objService.DB_ExecUpdateSQL("Update WXMTUser set ValidFlag=0 ", False)

            Do
            For lIndex = 0 To openIdResult.count - 1
                userInfo = Senparc.Weixin.MP.AdvancedAPIs.UserApi.Info(strAccess_Token, openIdResult.data.openid(lIndex))
                strOpenID = userInfo.openid
                strNickName = userInfo.nickname
                lSex = userInfo.sex
                strCity = userInfo.city
                strCountry = userInfo.country
                strProvince = userInfo.province
                strLanguage = userInfo.language
                strHeadImgUrl = userInfo.headimgurl
                lSubScribeTime = userInfo.subscribe_time

                ' An existing row is matched by OpenID and loaded, so its custom fields (ShowName,
                ' creation data) survive. An empty ID leaves oUser in its cleared state, so
                ' SaveToDB works on a fresh record.
                rs = G_objService.DB_ExecSelectSQL("Select WXUserID From WXMTUser Where OpenID = '" & Replace(strOpenID, "'", "''") & "'", False)
                If rs.EOF = False Then
                    strUserID = G_objService.SB_MyVal(rs.Fields("WXUserID").Value)
                Else
                    strUserID = ""
                End If

                If strUserID.Equals("") Then
                Else
                    oUser.LoadFromDB(strUserID)
                End If
                oUser.OpenID = strOpenID
                oUser.NickName = strNickName
                oUser.Sex = lSex
                oUser.City = strCity
                oUser.Country = strCountry
                oUser.Province = strProvince
                oUser.WXLanguage = strLanguage
                oUser.HeadImgUrl = strHeadImgUrl
                ' The subscribe time is in Unix seconds and is shifted by 8 hours. For example,
                ' 3600 becomes nine hours after the epoch start.
                oUser.SubScribe_Time = SubFromUnixTime(lSubScribeTime, 8)
                oUser.ValidFlag = 1

                ' A date this early marks a record never saved before, so creation date and
                ' creator are filled only for new users.
                If oUser.MakingDate < "1910-01-01" Then
                    oUser.MakingDate = Now
                End If
                If oUser.MakingPersonNo = "" Then
                    oUser.MakingPersonNo = G_objService.LG_GetParaStr(101)
                End If

                ' A ShowName that is already set is kept, so only new or unnamed users take the
                ' WeChat nickname.
                If oUser.ShowName = "" Then
                    oUser.ShowName = oUser.NickName
                End If

                oUser.LatestPersonNo = G_objService.LG_GetParaStr(101)
                oUser.LatestDate = Now
                oUser.SaveToDB()
                ' Resets the shared oUser so the next follower does not inherit this one's loaded
                ' fields.
                oUser.ClearData(False)

            Next
            If openIdResult.count = 0 OrElse String.IsNullOrEmpty(openIdResult.next_openid) Then Exit Do
            openIdResult = Senparc.Weixin.MP.AdvancedAPIs.UserApi.Get(strAccess_Token, openIdResult.next_openid)
            Loop

            Return True

        Catch oError As Exception
            strErrorMsg = oError.Message
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Exchanges the OAuth "CODE" request parameter for the visitor's OpenID and returns an empty
    ''' string on any failure. The WXSysAccessToken call matters mainly because it loads AppID and
    ''' AppSecret into oApp; the returned token itself is not used in the exchange.
    ''' </summary>
    Public Function WXGetCurrOpenID(lWXCustomerID As Integer, oPage As Object) As String
        Dim strWxCode As String
        Dim strAccess_Token As String

        strWxCode = G_objService.SB_MyTrim(oPage.Request("CODE"))

        strAccess_Token = WXSysAccessToken(lWXCustomerID)

        Try
            Dim oAccessToken As Senparc.Weixin.MP.AdvancedAPIs.OAuth.OAuthAccessTokenResult
            Dim strOpenID As String

            oAccessToken = Senparc.Weixin.MP.AdvancedAPIs.OAuthApi.GetAccessToken(oApp.AppID, oApp.AppSecret, strWxCode)

            If oAccessToken.errcode = Senparc.Weixin.ReturnCode.请求成功 Then
                strOpenID = oAccessToken.openid
                Return strOpenID
            Else
                Return ""
            End If
        Catch oError As Exception
            G_objService.Sys_WriteDebug("WXGetCurrOpenID", oError.Message)
            ' The code is logged too, so a rejected or reused code can be matched to the failure.
            G_objService.Sys_WriteDebug("strWXCode", strWxCode)
            Return ""
        End Try

    End Function

    ''' <summary>
    ''' Always returns a WXMTUser with the service set. It is loaded only when the visitor's OpenID
    ''' resolves and matches a row, otherwise it stays empty, so callers must check its fields.
    ''' </summary>
    Public Function WXGetCurrUserNo(lWXCustomerID As Integer, oPage As Object) As WXMTUser
        Dim oUser As New WXMTUser
        oUser.SetService(G_objService)
        Dim strOpenID As String = WXGetCurrOpenID(lWXCustomerID, oPage)
        If strOpenID.Length > 0 Then
            Dim rs As Recordset
            rs = G_objService.DB_ExecSelectSQL("Select WXUserID from WXMTUser Where OpenID='" & Replace(strOpenID, "'", "''") & "'", False)
            If rs.EOF = False Then
                oUser.LoadFromDB(rs.Fields("WXUserID").Value)
            End If
            Return oUser
        Else
            Return oUser
        End If
    End Function

    ''' <summary>
    ''' Sends a plain-text customer message using account 1's token, whatever account the recipient
    ''' belongs to. lUserType 1 means the identifier is a staff number that must map to a stored
    ''' OpenID first.
    ''' </summary>
    Public Function WXSendMsg(lUserType As Integer, strOpenID As String, strMsg As String) As Boolean
        Dim strAccess_Token As String
        Dim result As Senparc.Weixin.Entities.WxJsonResult

        strAccess_Token = WXSysAccessToken(1)

        If lUserType = 1 Then
            'strOpenID取的是员工号，需要转换
            Dim rs As Recordset
            rs = G_objService.DB_ExecSelectSQL("Select OpenID From WXMTUser Where StaffNo = '" & Replace(strOpenID, "'", "''") & "'", False)
            If rs.EOF = False Then
                strOpenID = G_objService.SB_MyTrim(rs.Fields("OpenID").Value)
            Else
                strErrorMsg = "员工" & strOpenID & "没有对应的微信号！"
                Return False
            End If
        End If

        ' A failed send returns False with the API's errmsg in ErrorMessage.
        result = CustomApi.SendText(strAccess_Token, strOpenID, strMsg)

        If result.errcode = Senparc.Weixin.ReturnCode.请求成功 Then
            Return True
        Else
            strErrorMsg = result.errmsg
            Return False
        End If

    End Function

    ''' <summary>
    ''' The first element of ArrMsg fills "first" and the last fills "remark", and up to eight
    ''' elements between them fill keyword1 to keyword8 in order. Extra middle elements are dropped.
    ''' Like WXSendMsg, it uses account 1's token and turns staff numbers into OpenIDs.
    ''' </summary>
    Public Function WXSendTempletMsg(lUserType As Integer, strTempletID As String, strOpenID As String, strLinkURL As String, ArrMsg() As String) As Boolean
        Dim strAccess_Token As String
        Dim result As Senparc.Weixin.MP.AdvancedAPIs.TemplateMessage.SendTemplateMessageResult
        Dim msgData As TemplateData

        strAccess_Token = WXSysAccessToken(1)

        If lUserType = 1 Then
            'strOpenID取的是员工号，需要转换

            Dim rs As Recordset
            rs = G_objService.DB_ExecSelectSQL("Select OpenID From WXMTUser Where StaffNo = '" & Replace(strOpenID, "'", "''") & "'", False)
            If rs.EOF = False Then
                strOpenID = G_objService.SB_MyTrim(rs.Fields("OpenID").Value)
            Else
                strErrorMsg = "员工" & strOpenID & "没有对应的微信号！"
                Return False
            End If
        End If

        msgData = New TemplateData()

        ' An empty ArrMsg throws here. There is no Try, so the exception goes to the caller.
        msgData.first = New TemplateMessage.TemplateDataItem(ArrMsg(0), "#173177")


        ' Each guard sets keyword N only when element N is not the last element. For example, a
        ' length of 4 gives first=0, keyword1=1, keyword2=2 and remark=3. A length of 1 makes
        ' first and remark the same text.
        If ArrMsg.Length > 2 Then
            msgData.keyword1 = New TemplateMessage.TemplateDataItem(ArrMsg(1), "#173177")
        End If

        If ArrMsg.Length > 3 Then
            msgData.keyword2 = New TemplateMessage.TemplateDataItem(ArrMsg(2), "#173177")
        End If

        If ArrMsg.Length > 4 Then
            msgData.keyword3 = New TemplateMessage.TemplateDataItem(ArrMsg(3), "#173177")
        End If

        If ArrMsg.Length > 5 Then
            msgData.keyword4 = New TemplateMessage.TemplateDataItem(ArrMsg(4), "#173177")
        End If

        If ArrMsg.Length > 6 Then
            msgData.keyword5 = New TemplateMessage.TemplateDataItem(ArrMsg(5), "#173177")
        End If

        If ArrMsg.Length > 7 Then
            msgData.keyword6 = New TemplateMessage.TemplateDataItem(ArrMsg(6), "#173177")
        End If

        If ArrMsg.Length > 8 Then
            msgData.keyword7 = New TemplateMessage.TemplateDataItem(ArrMsg(7), "#173177")
        End If

        If ArrMsg.Length > 9 Then
            msgData.keyword8 = New TemplateMessage.TemplateDataItem(ArrMsg(8), "#173177")
        End If

        ' Always the last element, even when it was also used for "first" with a single-element
        ' array.
        msgData.remark = New TemplateMessage.TemplateDataItem(ArrMsg(ArrMsg.Length - 1), "#173177")

        result = TemplateApi.SendTemplateMessage(strAccess_Token, strOpenID, strTempletID, "", strLinkURL, msgData)

        If result.errcode = Senparc.Weixin.ReturnCode.请求成功 Then
            Return True
        Else
            strErrorMsg = result.errmsg
            Return False
        End If

    End Function

    ''' <summary>
    ''' Adds intTime seconds to the Unix epoch and then intTimeZone hours, giving a fixed-offset
    ''' local time with no daylight-saving handling.
    ''' </summary>
    Private Function SubFromUnixTime(intTime As Long, intTimeZone As Integer) As DateTime
        Dim time As DateTime
        time = DateAdd("s", intTime, "1970-1-1 0:0:0")
        time = DateAdd("h", intTimeZone, time)
        Return time
    End Function

    ''' <summary>
    ''' Carries the values of one template message. The property names are the template's data keys,
    ''' so they must match the placeholders defined in the WeChat template. Keywords that are not
    ''' set stay Nothing.
    ''' </summary>
    Private Class TemplateData
        Public Property first As TemplateMessage.TemplateDataItem
        Public Property keyword1 As TemplateMessage.TemplateDataItem
        Public Property keyword2 As TemplateMessage.TemplateDataItem
        Public Property keyword3 As TemplateMessage.TemplateDataItem
        Public Property keyword4 As TemplateMessage.TemplateDataItem
        Public Property keyword5 As TemplateMessage.TemplateDataItem
        Public Property keyword6 As TemplateMessage.TemplateDataItem
        Public Property keyword7 As TemplateMessage.TemplateDataItem
        Public Property keyword8 As TemplateMessage.TemplateDataItem
        Public Property remark As TemplateMessage.TemplateDataItem

    End Class

End Class
