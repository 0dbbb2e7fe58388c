' Provides a desktop editor for one form-list button record: it loads the record by ID or seeds a
' new one from a standard button type, copies its fields into text boxes, and writes them back on
' save. The same form compiles or test-runs the server or visibility script of the selected tab
' through one shared SysScript instance, whose references are added once at load. Template buttons
' fill the JavaScript or VB body boxes with generated code that keeps @...@ placeholders as
' literal text. Saving checks the InnerIdx (AjaxIdx) for uniqueness when InnerType is 1. The
' caller must set lBtnID, lFormListIndex, lBtnType and lInnerType before the form loads.
Imports Fennoza.CalvoBex
Imports Fennoza.SysScript
Imports Fennoza.SysDataImport
Public Class frmExecCode

#Region "初始化"
   ''' <summary>
   ''' One script engine is shared by compile and run. Its references are added only in Form_Load,
   ''' so both actions reuse them.
   ''' </summary>
   Dim oScript As New Fennoza.SysScript.SysScript(False)
   ''' <summary>
   ''' Set by the caller before showing the form. Any value above 0 loads that record; 0 or less
   ''' starts a new button seeded from lBtnType.
   ''' </summary>
   Public lBtnID As Integer = -1
   ''' <summary>
   ''' Copied into the record only when a new, still-empty record is saved.
   ''' </summary>
   Public lFormListIndex As Integer = -1   '装挂按钮的FormList
   ''' <summary>
   ''' Selects the template in AddStdButton (1, 2, 4 and 6 are handled) and becomes ListBtnType of a
   ''' new record. Type 4 also switches BtnJSDeleteMulti to delete mode.
   ''' </summary>
   Public lBtnType As Integer = 0
   ''' <summary>
   ''' A value of 1 makes AjaxIdx mandatory and unique on save; 0 skips the uniqueness query. For a
   ''' loaded record it is overwritten with the record's own InnerType.
   ''' </summary>
   Public lInnerType As Integer = 0
   ''' <summary>
   ''' The record being edited. It needs SetService before ClearData, LoadFromDB or SaveToDB.
   ''' </summary>
   Dim oFormListBtn As New Fennoza.AWSysPrevlige.SysFormListBtn
   ''' <summary>
   ''' The order matters: references first, then the service on the record, then either load or
   ''' seed, and last the AjaxIdx marker, which depends on lInnerType as updated by the load.
   ''' </summary>
   Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
      ' The reference list is one comma-separated string. The loop takes items by 1-based index,
      ' so a two-item list yields indexes 1 and 2. An empty string adds nothing.
      Dim strRef As String = SubGetScriptAddRef()
      If strRef.Length > 0 Then
         For i As Integer = 1 To G_objService.SB_SeperateGetCount(strRef, ",")
            oScript.AddReference(G_objService.SB_SeperateGetItem(strRef, i, ","))
         Next
      End If

      ' Must run before LoadFromDB or ClearData below, since both work against the service.
      oFormListBtn.SetService(G_objService)

      ' Loading replaces lInnerType with the stored value, so the caller's lInnerType only applies
      ' to new buttons.
      If lBtnID > 0 Then
         LoadSvrBodySource(lBtnID)
         lInnerType = oFormListBtn.InnerType
      Else
         ' The record is cleared first so AddStdButton writes onto empty fields. ListBtnType is
         ' set afterwards because AddStdButton does not set it. The record stays in the empty
         ' status that BtnSave_Click tests for.
         oFormListBtn.ClearData(False)
         AddStdButton(lBtnType)
         oFormListBtn.ListBtnType = lBtnType

         txtFormListBtnID.Text = oFormListBtn.FormListBtnID
         txtListBtnType.Text = oFormListBtn.ListBtnType
         txtBtnName.Text = oFormListBtn.BtnName
         txtFunctionName.Text = oFormListBtn.FunctionName
         txtBtnCaptionIdx.Text = oFormListBtn.BtnCaptionIdx
         txtBtnCaption.Text = oFormListBtn.BtnCaption
         txtBtnTitleIdx.Text = oFormListBtn.BtnTitleIdx
         txtBtnTitle.Text = oFormListBtn.BtnTitle
         txtBtnWidth.Text = oFormListBtn.BtnWidth
         txtDisableType.Text = oFormListBtn.DisableType
         txtPrvLockType.Text = oFormListBtn.PrvLockType
         txtBtnNote.Text = oFormListBtn.BtnNote
         txtOrderIdx.Text = oFormListBtn.OrderIdx
         txtValidFlag.Text = oFormListBtn.ValidFlag
         txtPrvBtnValIdx.Text = oFormListBtn.PrvBtnValIdx
         txtPrvBtnBitIdx.Text = oFormListBtn.PrvBtnBitIdx
         txtPrvShowFlag.Text = oFormListBtn.PrvShowFlag
         txtMatchIdx.Text = oFormListBtn.MatchIdx
         txtInnerIdx.Text = oFormListBtn.InnerIdx
         txtNewShowFlag.Text = oFormListBtn.NewShowFlag
         txtBtnMenuType.Text = oFormListBtn.BtnMenuType
         txtFunctionBody.Text = oFormListBtn.FunctionBody
         txtServerBody.Text = oFormListBtn.ServerBody
         txtVisibleBody.Text = oFormListBtn.VisibleBody

      End If
      ' Red marks the AjaxIdx box as required, matching the check in BtnSave_Click.
      If lInnerType = 1 Then

         lblAjaxIdx.BackColor = Color.Red

      End If


   End Sub
#End Region

#Region "编译/执行"

	''' <summary>
	''' Only the server or visibility tab gives code; other tabs yield an empty string and the
	''' message. A False from Compile leaves txtError unchanged, and only exceptions replace its
	''' text.
	''' </summary>
	Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnCompile.Click
		Dim strSource As String = GetCurrCode()
		If strSource.Length = 0 Then
			MsgBox("当前代码不可执行!")
			Return
		End If
		oScript.SourceCode = strSource
		Try
			If oScript.Compile Then
				txtError.Text = "[" & Date.Now.ToString & "] 编译成功通过!"
			End If
		Catch ex As Exception
			txtError.Text = ex.Message
		End Try

	End Sub

   '执行一次
   Private Sub BtnRunning_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnRunning.Click
      Dim strSource As String = GetCurrCode()
      If strSource.Length = 0 Then
         MsgBox("当前代码不可执行!")
         Return
      End If
      oScript.SourceCode = strSource
      ' The three free-text boxes become a three-slot parameter array (indexes 0 to 2). The VB
      ' templates below read the first slot as oArrPara(0).
      Dim oPara(2) As Object
      oPara(0) = txtPara1.Text
      oPara(1) = txtPara2.Text
      oPara(2) = txtPara3.Text

      ' Slot 0 must hold the SysBaseAjax result, because the server templates cast oRetPara(0)
      ' back to that type and set IsOK and ErrorMessage on it. Slot 1 stays Nothing.
      Dim oRetPara(1) As Object
      Dim oRet As New Fennoza.SysScript.SysBaseAjax
      oRetPara(0) = oRet
      Try
         ' The result XML appears only when Running returns True. A False result shows nothing,
         ' and exceptions go to txtError.
         If oScript.Running(G_objService, oPara, oRetPara) = True Then
            MsgBox(oRet.MakeRetXML)
            Return
         End If
      Catch ex As Exception
         txtError.Text = ex.Message
      End Try
   End Sub

#End Region

#Region "FormListBtn编辑"
   ''' <summary>
   ''' Copies every record field into its text box, including BtnImg. On a failed load the boxes
   ''' keep their previous text and only the record's ErrorMessage is shown.
   ''' </summary>
   Private Sub LoadSvrBodySource(ByVal lMyBtnID As Integer)
      If oFormListBtn.LoadFromDB(lMyBtnID) = True Then
         txtFormListBtnID.Text = oFormListBtn.FormListBtnID
         txtListBtnType.Text = oFormListBtn.ListBtnType
         txtBtnName.Text = oFormListBtn.BtnName
         txtFunctionName.Text = oFormListBtn.FunctionName
         txtBtnCaptionIdx.Text = oFormListBtn.BtnCaptionIdx
         txtBtnCaption.Text = oFormListBtn.BtnCaption
         txtBtnTitleIdx.Text = oFormListBtn.BtnTitleIdx
         txtBtnTitle.Text = oFormListBtn.BtnTitle
         txtBtnWidth.Text = oFormListBtn.BtnWidth
         txtDisableType.Text = oFormListBtn.DisableType
         txtPrvLockType.Text = oFormListBtn.PrvLockType
         txtBtnNote.Text = oFormListBtn.BtnNote
         txtOrderIdx.Text = oFormListBtn.OrderIdx
         txtValidFlag.Text = oFormListBtn.ValidFlag
         txtPrvBtnValIdx.Text = oFormListBtn.PrvBtnValIdx
         txtPrvBtnBitIdx.Text = oFormListBtn.PrvBtnBitIdx
         txtPrvShowFlag.Text = oFormListBtn.PrvShowFlag
         txtMatchIdx.Text = oFormListBtn.MatchIdx
         txtInnerIdx.Text = oFormListBtn.InnerIdx
         txtNewShowFlag.Text = oFormListBtn.NewShowFlag
         txtBtnImg.Text = oFormListBtn.BtnImg
         txtBtnMenuType.Text = oFormListBtn.BtnMenuType
         txtFunctionBody.Text = oFormListBtn.FunctionBody
         txtServerBody.Text = oFormListBtn.ServerBody
         txtVisibleBody.Text = oFormListBtn.VisibleBody
      Else
         MsgBox("装载FormListBtn错误!" & oFormListBtn.ErrorMessage)
      End If
   End Sub

   ''' <summary>
   ''' Returns its argument unchanged.
   ''' </summary>
   Private Function PrcText(ByVal strText As String) As String
      Return strText
   End Function

   ''' <summary>
   ''' Maps the selected tab to the runnable source: index 2 is the server body and 3 is the
   ''' visibility body. All other tabs, including the JavaScript function body, give an empty
   ''' string, which callers treat as not executable.
   ''' </summary>
   Private Function GetCurrCode() As String
      Select Case Me.ssTab.SelectedIndex
         Case 2
            Return Me.txtServerBody.Text
         Case 3
            Return Me.txtVisibleBody.Text
         Case Else
            Return ""
      End Select
   End Function

   ''' <summary>
   ''' The flow is: confirm, validate AjaxIdx, check uniqueness (new records excluding no row,
   ''' existing ones excluding themselves), copy the boxes into the record, normalise InnerIdx and
   ''' save.
   ''' </summary>
   Private Sub BtnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSave.Click

      If MsgBox("确实要保存修改?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
         Return
      End If

      '检查InnerIdx
      Dim lInnerIdx As Integer = G_objService.SB_MyVal(txtInnerIdx.Text)
      ' SB_MyVal turns the box text into a number, so empty or non-numeric text ends up as 0 or
      ' less and is rejected here.
      If lInnerType = 1 Then  '需要AjaxIdx的模式
         If lInnerIdx <= 0 Then
            MsgBox("AjaxIdx不能为空!")
            Return
         End If
      End If


      ' An empty status means the record came from ClearData, so this is an insert. FormListIndex,
      ' ListBtnType and InnerType exist only in the form's fields and must be copied before
      ' saving.
      If oFormListBtn.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYSOSEmpty Then
         oFormListBtn.FormListIndex = lFormListIndex  '清空新增时,需要设置FormListIndex
         oFormListBtn.ListBtnType = lBtnType
         oFormListBtn.InnerType = lInnerType
         ' Passing -1 as the ID makes the check ignore the ID, so any row with the same InnerIdx
         ' counts as a duplicate.
         If SubChkInnerIdxExist(True, lInnerIdx, -1) = True Then
            MsgBox("AjaxIdx已经存在，不可重复!")
            Return
         End If
      Else
         ' Passing the record's own ID excludes it, so saving an unchanged InnerIdx does not
         ' report itself as a duplicate.
         If SubChkInnerIdxExist(False, lInnerIdx, oFormListBtn.FormListBtnID) = True Then
            MsgBox("AjaxIdx已经存在，不可重复!")
            Return
         End If
      End If

      ' Text fields pass through SB_MyTrim and numeric fields through SB_MyVal. BtnImg and
      ' BtnMenuType are copied as typed.
      oFormListBtn.BtnName = G_objService.SB_MyTrim(txtBtnName.Text)
      oFormListBtn.FunctionName = G_objService.SB_MyTrim(txtFunctionName.Text)
      oFormListBtn.BtnCaptionIdx = G_objService.SB_MyVal(txtBtnCaptionIdx.Text)
      oFormListBtn.BtnCaption = G_objService.SB_MyTrim(txtBtnCaption.Text)
      oFormListBtn.BtnTitleIdx = G_objService.SB_MyVal(txtBtnTitleIdx.Text)
      oFormListBtn.BtnTitle = G_objService.SB_MyTrim(txtBtnTitle.Text)
      oFormListBtn.BtnWidth = G_objService.SB_MyVal(txtBtnWidth.Text)
      oFormListBtn.DisableType = G_objService.SB_MyVal(txtDisableType.Text)
      oFormListBtn.PrvLockType = G_objService.SB_MyVal(txtPrvLockType.Text)
      oFormListBtn.BtnNote = G_objService.SB_MyTrim(txtBtnNote.Text)
      oFormListBtn.OrderIdx = G_objService.SB_MyVal(txtOrderIdx.Text)
      oFormListBtn.ValidFlag = G_objService.SB_MyVal(txtValidFlag.Text)
      oFormListBtn.PrvBtnValIdx = G_objService.SB_MyVal(txtPrvBtnValIdx.Text)
      oFormListBtn.PrvBtnBitIdx = G_objService.SB_MyVal(txtPrvBtnBitIdx.Text)
      oFormListBtn.PrvShowFlag = G_objService.SB_MyVal(txtPrvShowFlag.Text)
      oFormListBtn.MatchIdx = G_objService.SB_MyVal(txtMatchIdx.Text)
      oFormListBtn.NewShowFlag = G_objService.SB_MyVal(txtNewShowFlag.Text)
      oFormListBtn.BtnImg = txtBtnImg.Text
      oFormListBtn.BtnMenuType = txtBtnMenuType.Text
      oFormListBtn.InnerIdx = lInnerIdx
      ' All values of 0 or less are stored as -1. For example, an input of 0 saves as -1.
      If oFormListBtn.InnerIdx <= 0 Then  '防止不能输入0
         oFormListBtn.InnerIdx = -1
      End If
      ' When the record's InnerType is 0, InnerIdx is always -1, whatever was typed.
      If oFormListBtn.InnerType = 0 Then
         oFormListBtn.InnerIdx = -1
      End If

      oFormListBtn.FunctionBody = txtFunctionBody.Text
      oFormListBtn.ServerBody = txtServerBody.Text
      oFormListBtn.VisibleBody = txtVisibleBody.Text

      ' On success the ID box is refreshed, which shows the ID of a newly inserted record. Nothing
      ' is shown when SaveToDB returns False.
      If oFormListBtn.SaveToDB() = True Then
         txtFormListBtnID.Text = oFormListBtn.FormListBtnID
         MsgBox("保存成功!")
      End If


   End Sub

#End Region

#Region "代码示例"

   ''' <summary>
   ''' This builds a multi-select AJAX handler. txtFunctionName is inserted verbatim before "{", so
   ''' it must already include its parentheses: "DoOpX()" gives "function DoOpX(){". txtBtnName is
   ''' used as the element id that is disabled during the call and enabled again afterwards.
   ''' </summary>
   Private Sub BtnJSMulti_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnJSMulti.Click

      If MsgBox("确实要使用基础代码?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
         Return
      End If
      Dim strCode As String = ""

      strCode += "function " & txtFunctionName.Text & "{" & vbCrLf
      strCode += "Ext.Msg.confirm(""@DBCap(1100024)@"",""@DBCap(1100045)@"",function(btn){if(btn==""yes""){" & vbCrLf
      strCode += vbCrLf
      ' The selected IDs go as one string in other-parameter 1. An empty selection returns before
      ' the button is disabled.
      strCode += "var strKeyIDs=new String(GetMulSelIDs());" & vbCrLf
      strCode += "if (strKeyIDs.length==0)return;" & vbCrLf
      strCode += vbCrLf
      strCode += "$('#" & txtBtnName.Text & "').attr('disabled', true);" & vbCrLf
      strCode += "objAjax.clearParam();" & vbCrLf
      strCode += "objAjax.execAddParaBase('@BtnID@');" & vbCrLf
      strCode += "objAjax.execAddParaOther(1, strKeyIDs)" & vbCrLf
      strCode += "if (objAjax.execAllOperate())" & vbCrLf
      strCode += "{" & vbCrLf
      strCode += "  if (objAjax.execGetResult())" & vbCrLf
      strCode += "   {" & vbCrLf
      strCode += "       ExtMsgAlert(""@DBCap(1100024)@"",""@DBCap(7009034)@"");" & vbCrLf
      strCode += "       $('#" & txtBtnName.Text & "').attr('disabled', false);" & vbCrLf
      strCode += "   }" & vbCrLf
      strCode += "   else{" & vbCrLf
      strCode += "       ExtMsgAlert(""@DBCap(1100024)@"", objAjax.execGetError());" & vbCrLf
      strCode += "       $('#" & txtBtnName.Text & "').attr('disabled', false);}" & vbCrLf
      strCode += "}" & vbCrLf
      strCode += "}})}" & vbCrLf
      txtFunctionBody.Text = strCode

   End Sub

   ''' <summary>
   ''' This is the single-row form of the template above. The key is taken from column 0 of the
   ''' current grid row.
   ''' </summary>
   Private Sub BtnJSSingle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnJSSingle.Click
      '单选
      If MsgBox("确实要使用基础代码?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
         Return
      End If

      Dim strCode As String = ""
      strCode += "function " & txtFunctionName.Text & "{" & vbCrLf
      strCode += "Ext.Msg.confirm(""@DBCap(1100024)@"",""@DBCap(1100045)@"",function(btn){if(btn==""yes""){" & vbCrLf
      strCode += vbCrLf
      strCode += "var lKey=new String(GetCellValue(GetRowCurr(),0));" & vbCrLf
      ' In JavaScript an empty string compares as 0, so an empty cell also stops here.
      strCode += "if (lKey<=0)return;" & vbCrLf
      strCode += vbCrLf
      strCode += "$('#" & txtBtnName.Text & "').attr('disabled', true);" & vbCrLf
      strCode += "objAjax.clearParam();" & vbCrLf
      strCode += "objAjax.execAddParaBase('@BtnID@');" & vbCrLf
      strCode += "objAjax.execAddParaOther(1, lKey);" & vbCrLf
      strCode += "if (objAjax.execAllOperate())" & vbCrLf
      strCode += "{" & vbCrLf
      strCode += "  if (objAjax.execGetResult())" & vbCrLf
      strCode += "   {" & vbCrLf
      strCode += "       ExtMsgAlert(""@DBCap(1100024)@"",""@DBCap(7009034)@"");" & vbCrLf
      strCode += "       $('#" & txtBtnName.Text & "').attr('disabled', false);" & vbCrLf
      strCode += "   }" & vbCrLf
      strCode += "   else{" & vbCrLf
      strCode += "       ExtMsgAlert(""@DBCap(1100024)@"", objAjax.execGetError());" & vbCrLf
      strCode += "       $('#" & txtBtnName.Text & "').attr('disabled', false);}" & vbCrLf
      strCode += "}" & vbCrLf
      strCode += "}})}" & vbCrLf
      txtFunctionBody.Text = strCode

   End Sub
   ''' <summary>
   ''' The generated VB reads oRetPara(0) as the result object and parses oArrPara(0) as the key.
   ''' Keys below 1 return early with IsOK False; otherwise IsOK follows the MakeInCommitCancel
   ''' outcome and the callee's ErrorMessage.
   ''' </summary>
   Private Sub BtnVBSingle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnVBSingle.Click
      '单选
      If MsgBox("确实要使用基础代码?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
         Return
      End If
      Dim strCode As String = ""
      strCode += "Dim oRet As Fennoza.SysScript.SysBaseAjax = oRetPara(0)" & vbCrLf
      strCode += "Dim lKeyID As Integer = G_objService.SB_MyVal(oArrPara(0))" & vbCrLf
      strCode += "if lKeyID <1 then" & vbCrLf
      strCode += vbTab & "oRet.IsOK = false" & vbCrLf
      strCode += vbTab & "oRet.ErrorMessage = ""KeyID错误,请选择正确的数据！""" & vbCrLf
      strCode += vbTab & "return" & vbCrLf
      strCode += "End if" & vbCrLf
      strCode += vbCrLf
      strCode += "Dim oInMain As New Fennoza.AWWMSMain.WMSInMain" & vbCrLf
      strCode += "oInMain.SetService(G_objService)" & vbCrLf
      strCode += "If oInMain.MakeInCommitCancel(lKeyID) = True Then" & vbCrLf
      strCode += vbTab & "oRet.IsOK = true" & vbCrLf
      strCode += vbTab & "oRet.ErrorMessage = ""@DBCap(7009034)@""" & vbCrLf
      strCode += "else" & vbCrLf
      strCode += vbTab & "oRet.IsOK = false" & vbCrLf
      strCode += vbTab & "oRet.ErrorMessage = oInMain.ErrorMessage" & vbCrLf
      strCode += "End If" & vbCrLf
      txtServerBody.Text = strCode

   End Sub
   ''' <summary>
   ''' The generated VB calls MakeInCommit for each listed ID. It keeps going after failures and
   ''' appends "ID=&lt;id&gt;…&lt;BR&gt;" for each one. IsOK is True only if every call succeeded;
   ''' otherwise the combined message is returned. An empty list fails before any call.
   ''' </summary>
   Private Sub BtnVBMulti_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnVBMulti.Click
      If MsgBox("确实要使用基础代码?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
         Return
      End If
      Dim strCode As String = ""
      strCode += "Dim oRet As Fennoza.SysScript.SysBaseAjax = oRetPara(0)" & vbCrLf
      strCode += "Dim strKeyIDs As String = G_objService.SB_MyTrim(oArrPara(0))" & vbCrLf
      strCode += "if strKeyIDs.Length=0 then" & vbCrLf
      strCode += vbTab & "oRet.IsOK = false" & vbCrLf
      strCode += vbTab & "oRet.ErrorMessage = ""@DBCap(1000401)@""" & vbCrLf
      strCode += vbTab & "return" & vbCrLf
      strCode += "End if" & vbCrLf
      strCode += vbCrLf
      strCode += "Dim oInMain As New Fennoza.AWWMSMain.WMSInMain" & vbCrLf
      strCode += "oInMain.SetService(G_objService)" & vbCrLf
      strCode += vbCrLf
      strCode += "dim m_strErrorMsg as string" & vbCrLf
      strCode += "dim bAllOK as Boolean=True" & vbCrLf
      strCode += "dim i as Integer" & vbCrLf
      strCode += "For i = 1 To G_objService.SB_SeperateGetCount(strKeyIDs)" & vbCrLf
      strCode += vbTab & "Dim lKeyID As Integer =G_objService.SB_SeperateGetItem(strKeyIDs, i)" & vbCrLf
      strCode += vbTab & "If oInMain.MakeInCommit(lKeyID) = False Then" & vbCrLf
      strCode += vbTab & vbTab & "bAllOK = False" & vbCrLf
      strCode += vbTab & vbTab & "m_strErrorMsg = m_strErrorMsg & ""ID="" & lKeyID & ""操作错误！"" & oInMain .ErrorMessage & ""<BR>""" & vbCrLf
      strCode += vbTab & "End If" & vbCrLf
      strCode += "Next" & vbCrLf
      strCode += "if bAllOK=True Then" & vbCrLf
      strCode += vbTab & "oRet.IsOK = true" & vbCrLf
      strCode += vbTab & "oRet.ErrorMessage = ""@DBCap(7009034)@""" & vbCrLf
      strCode += "Else" & vbCrLf
      strCode += vbTab & "oRet.IsOK = false" & vbCrLf
      strCode += vbTab & "oRet.ErrorMessage = m_strErrorMsg" & vbCrLf
      strCode += "End if" & vbCrLf
      txtServerBody.Text = strCode

   End Sub
   ''' <summary>
   ''' The visibility template only stores False in oRetPara(0).
   ''' </summary>
   Private Sub BtnVisCode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnVisCode.Click
      If MsgBox("确实要使用基础代码?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
         Return
      End If
      Dim strCode As String = ""
      strCode += "oRetPara(0) = False" & vbCrLf
      txtVisibleBody.Text = strCode

   End Sub

   ''' <summary>
   ''' Fills caption, title, their index numbers, name and function for type codes 1, 2, 4 and 6;
   ''' any other code leaves the cleared record unchanged. Case 4 assigns the still-empty strBody,
   ''' and case 6 sets no BtnName. No return value is assigned, so the function yields False.
   ''' </summary>
   Private Function AddStdButton(ByVal lBtnIdx As Integer) As Boolean
      Dim strBody As String = ""
      Select Case lBtnIdx
         Case 1
            strBody = SubMakeCodeJSNew()
            oFormListBtn.BtnCaption = "新增"
            oFormListBtn.BtnCaptionIdx = 7004000
            oFormListBtn.BtnTitle = "新增一条记录"
            oFormListBtn.BtnTitleIdx = 7004001
            oFormListBtn.BtnName = "BtnNew"
            oFormListBtn.NewShowFlag = 0
            oFormListBtn.FunctionName = "DoOpNew"
            oFormListBtn.FunctionBody = strBody

         Case 2
            strBody = SubMakeCodeJSEdit()
            oFormListBtn.BtnCaption = "修改"
            oFormListBtn.BtnCaptionIdx = 7004020
            oFormListBtn.BtnTitle = "修改当前所选择的记录"
            oFormListBtn.BtnTitleIdx = 7004021
            oFormListBtn.BtnName = "BtnUpdate"
            oFormListBtn.FunctionName = "DoOpEdit"
            oFormListBtn.FunctionBody = strBody

         Case 4

            oFormListBtn.BtnCaption = "删除"
            oFormListBtn.BtnCaptionIdx = 7004016
            oFormListBtn.BtnTitle = "删除当前所选择的记录"
            oFormListBtn.BtnTitleIdx = 7004017
            oFormListBtn.BtnName = "BtnDel"
            oFormListBtn.FunctionName = "DoOpDel"
            oFormListBtn.FunctionBody = strBody

         Case 6

            ' @PrtIdx@ and @PrtSQL@ stay as literal placeholder tokens in the stored body.
            strBody = "function DoOpPrint(){SysDoPrint(0,@PrtIdx@,-1,""@PrtSQL@"");}" & vbCrLf
            oFormListBtn.BtnCaption = "打印"
            oFormListBtn.BtnCaptionIdx = 7004006
            oFormListBtn.BtnTitle = "打印当前内容"
            oFormListBtn.BtnTitleIdx = 7004007
            oFormListBtn.FunctionName = "DoOpPrint"
            oFormListBtn.FunctionBody = strBody

      End Select

   End Function

   Private Sub BtnJSNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnJSNew.Click
      If MsgBox("确实要使用基础代码?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
         Return
      End If
      txtFunctionBody.Text = SubMakeCodeJSNew()
   End Sub

   Private Function SubMakeCodeJSNew() As String
      Dim strCode As String = ""

      strCode = "function DoOpNew(oGrid,lFormIdx,lEditType,lRowIdx){" & vbCrLf
      strCode += vbTab & "var strPara='?FatherKey=-1&MatchIndex=-1';" & vbCrLf
      strCode += vbTab & "window.open('XXXX.aspx'+strPara,'','left=0,top=0,width='+(screen.availWidth+8)+',height='+(screen.availHeight+8)+',toolbar=2,location=2,directories=2,status=2,menubar=2,scrollbars=2,resizable=2,copyhistory=2');" & vbCrLf
      strCode += "}" & vbCrLf
      strCode += vbCrLf
      strCode += vbCrLf
      strCode += "function DoOpNew(oGrid,lFormIdx,lEditType,lRowIdx){" & vbCrLf
      strCode += "var lKey=@Para1@;" & vbCrLf
      strCode += "if (lKey<=0)return;" & vbCrLf
      strCode += "var strURL=""../TMS/TMSOrderItemRec.aspx?MatchIndex=-1&OrderBillID=""+lKey;" & vbCrLf
      strCode += "parent.G_Dialog("""",strURL,900,540,2);" & vbCrLf
      strCode += "}" & vbCrLf
      Return strCode
   End Function

   Private Function SubMakeCodeJSNewParaID() As String
      Dim strCode As String = ""
      strCode += "function DoOpNew(oGrid,lFormIdx,lEditType,lRowIdx){" & vbCrLf
      strCode += "var lKey=@Para1@;" & vbCrLf
      strCode += "if (lKey<=0)return;" & vbCrLf
      strCode += "var strPara='?FatherKey='+lKey;" & vbCrLf
      strCode += "strcWinStyle = ""dialogWidth:600pt;dialogHeight:300pt;center:yes;resizable:on;status:no;toolbar:no;menubar:no;scrollbars:no;location:no"";" & vbCrLf
      strCode += "if (window.showModalDialog(""../WMS/WMSInPreItemRec.aspx""+strPara,"""",strcWinStyle)==""1"")" & vbCrLf
      strCode += ";//RefreshData();" & vbCrLf
      strCode += "}" & vbCrLf
      Return strCode
   End Function

   ''' <summary>
   ''' Like SubMakeCodeJSNew, this emits two DoOpEdit variants, a window.open version and a G_Dialog
   ''' version. Both take the key from column 0 of the current row and return on an empty string.
   ''' </summary>
   Private Function SubMakeCodeJSEdit() As String
      Dim strCode As String

      strCode = "function DoOpEdit(oGrid,lFormIdx,lEditType,lRowIdx){" & vbCrLf
      strCode += vbTab & "var strKey=new String(GetCellValue(GetRowCurr(),0));" & vbCrLf
      strCode += vbTab & "if(strKey.length==0)return;" & vbCrLf
      strCode += vbTab & "var strPara='?MainKey=' + strKey;" & vbCrLf
      strCode += vbTab & "window.open('XXXX.aspx'+strPara,'','left=0,top=0,width='+(screen.availWidth+8)+',height='+(screen.availHeight+8)+',toolbar=2,location=2,directories=2,status=2,menubar=2,scrollbars=2,resizable=2,copyhistory=2');" & vbCrLf
      strCode += "}" & vbCrLf
      strCode += vbCrLf
      strCode += vbCrLf
      strCode += "function DoOpEdit(oGrid,lFormIdx,lEditType,lRowIdx)" & vbCrLf
      strCode += "{" & vbCrLf
      strCode += "var strKey=new String(GetCellValue(GetRowCurr(),0));" & vbCrLf
      strCode += "if(strKey.length==0) return;" & vbCrLf
      strCode += "var strURL=""../TMS/TMSOrderItemRec.aspx?MainKey=""+strKey;" & vbCrLf
      strCode += "parent.G_Dialog("""",strURL,900,540,2);" & vbCrLf

      strCode += "}" & vbCrLf
      Return strCode

   End Function

   Private Sub BtnEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnEdit.Click
      If MsgBox("确实要使用基础代码?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
         Return
      End If
      txtFunctionBody.Text = SubMakeCodeJSEdit()
   End Sub

   Private Sub BtnJSSingleParaID_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnJSSingleParaID.Click
      '单选  有参数ID
      If MsgBox("确实要使用基础代码?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
         Return
      End If
      Dim strCode As String = ""
      strCode += "function " & txtFunctionName.Text & "{" & vbCrLf
      strCode += "Ext.Msg.confirm(""@DBCap(1100024)@"",""@DBCap(1100045)@"",function(btn){if(btn==""yes""){" & vbCrLf
      strCode += vbCrLf

      strCode += "var lKey=@Para1@;" & vbCrLf
      strCode += "if (lKey<=0)return;" & vbCrLf
      strCode += vbCrLf
      strCode += "$('#" & txtBtnName.Text & "').attr('disabled', true);" & vbCrLf
      strCode += "objAjax.clearParam();" & vbCrLf
      strCode += "objAjax.execAddParaBase('@BtnID@');" & vbCrLf
      strCode += "objAjax.execAddParaOther(1,lKey)" & vbCrLf
      strCode += "if (objAjax.execAllOperate())" & vbCrLf
      strCode += "{" & vbCrLf
      strCode += "  if (objAjax.execGetResult())" & vbCrLf
      strCode += "   {" & vbCrLf
      strCode += "       ExtMsgAlert(""@DBCap(1100024)@"",""@DBCap(7009034)@"");" & vbCrLf
      strCode += "       $('#" & txtBtnName.Text & "').attr('disabled', false);" & vbCrLf
      strCode += "   }" & vbCrLf
      strCode += "   else{" & vbCrLf
      strCode += "       ExtMsgAlert(""@DBCap(1100024)@"", objAjax.execGetError());" & vbCrLf
      strCode += "       $('#" & txtBtnName.Text & "').attr('disabled', false);}" & vbCrLf
      strCode += "}" & vbCrLf
      strCode += "}})}" & vbCrLf
      txtFunctionBody.Text = strCode

   End Sub

   Private Sub BtnJSNewParaID_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnJSNewParaID.Click
      '新增 根据参数ID打开一个窗口
      If MsgBox("确实要使用基础代码?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
         Return
      End If
      txtFunctionBody.Text = SubMakeCodeJSNewParaID()

   End Sub
#End Region

#Region "编辑控制"
   ''' <summary>
   ''' Returns True when another row already uses lInnerIdx. If bNew is False, the row with ID
   ''' lBtnID is excluded. If lInnerType is 0, it returns False without querying. The parameter
   ''' lBtnID hides the form field of the same name.
   ''' </summary>
   Private Function SubChkInnerIdxExist(ByVal bNew As Boolean, ByVal lInnerIdx As Integer, ByVal lBtnID As Integer) As Boolean
      '检查是否已经存在
      '判断BtnID
      If lInnerType = 0 Then
         '不需要检查
         Return False
      End If
      Dim osql As String
      If bNew = True Then
         osql = "Select FormListBtnID From SysFormListBtn Where InnerIdx=" & lInnerIdx
      Else
         osql = "Select FormListBtnID From SysFormListBtn Where InnerIdx=" & lInnerIdx & " And FormListBtnID!=" & lBtnID
      End If
      Dim ors As ADODB.Recordset
      ors = G_objService.DB_ExecSelectSQL(osql, False)
      ' Any returned row means a duplicate. The recordset is closed on both paths before
      ' returning.
      If ors.EOF = False Then
         ors.Close()
         Return True

      End If
      ors.Close()
      Return False
   End Function

   ''' <summary>
   ''' The delete template uses the fixed name DoOpDel and the fixed element id BtnDel instead of
   ''' the text boxes. On success it removes the current grid row before showing the message.
   ''' </summary>
   Private Sub BtnJSDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnJSDelete.Click
      '删除
      If MsgBox("确实要使用基础代码?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
         Return
      End If
      Dim strCode As String = ""
      strCode = "function DoOpDel()" & vbCrLf
      strCode += "{Ext.Msg.confirm(""@DBCap(1100024)@"",""@DBCap(1000402)@"",function(btn){if(btn==""yes""){" & vbCrLf
      strCode += vbCrLf
      strCode += "var lKey=new String(GetCellValue(GetRowCurr(),0));" & vbCrLf
      strCode += "if (lKey<=0)return;" & vbCrLf
      strCode += vbCrLf
      strCode += "$('#BtnDel').attr('disabled', true);" & vbCrLf
      strCode += "objAjax.clearParam();" & vbCrLf
      strCode += "objAjax.execAddParaBase('@BtnID@');" & vbCrLf
      strCode += "objAjax.execAddParaOther(1, lKey);" & vbCrLf
      strCode += "if (objAjax.execAllOperate())" & vbCrLf
      strCode += "{" & vbCrLf
      strCode += "  if (objAjax.execGetResult())" & vbCrLf
      strCode += "   {" & vbCrLf
      strCode += "       DeleteRow(GetRowCurr());" & vbCrLf
      strCode += "       ExtMsgAlert(""@DBCap(1100024)@"",""@DBCap(7030005)@"");" & vbCrLf
      strCode += "       $('#BtnDel').attr('disabled', false);" & vbCrLf
      strCode += "   }" & vbCrLf
      strCode += "   else{" & vbCrLf
      strCode += "       ExtMsgAlert(""@DBCap(1100024)@"", objAjax.execGetError());" & vbCrLf
      strCode += "       $('#BtnDel').attr('disabled', false);" & vbCrLf
      strCode += "   }" & vbCrLf
      strCode += "}" & vbCrLf
      strCode += "}})}" & vbCrLf
      txtFunctionBody.Text = strCode

   End Sub

   ''' <summary>
   ''' Here "(){" is appended after txtFunctionName, so unlike the other templates the name must be
   ''' entered without parentheses. The dialog is told the callback name through FunExec and calls
   ''' AjaxDoXXXXXX with a JSON string.
   ''' </summary>
   Private Sub BtnJSFrame_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnJSFrame.Click
      If MsgBox("确实要使用基础代码?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
         Return
      End If
      '单选
      Dim strCode As String = ""
      strCode += "function " & txtFunctionName.Text & "(){" & vbCrLf
      strCode += "var strPara=""?FrameIdx=1000&FunExec=AjaxDoXXXXXX"";" & vbCrLf
      strCode += "$.showDialog({title:'选择目标库位',url:'../SysForm/SysAllAjaxForm.aspx'+strPara,width:520, height:300});" & vbCrLf
      strCode += "}" & vbCrLf
      strCode += vbCrLf
      strCode += "function AjaxDoXXXXXX(lFrameIdx,strAjax)" & vbCrLf
      strCode += "{" & vbCrLf
      ' The callback expects mtLocationNo and txtMoveNote in the JSON. An empty mtLocationNo stops
      ' it, and both values are sent as other-parameters 2 and 3 after the key.
      strCode += "var oRet = jQuery.parseJSON(strAjax);" & vbCrLf
      strCode += "if (oRet.mtLocationNo.length<1)" & vbCrLf
      strCode += "{" & vbCrLf
      strCode += vbTab & "alert(""目标库位不能为空！"")" & vbCrLf
      strCode += vbTab & "return;" & vbCrLf
      strCode += "}" & vbCrLf
      strCode += vbCrLf
      strCode += "var lKey=new String(GetCellValue(GetRowCurr(),0));" & vbCrLf
      strCode += "if (lKey<=0)return;" & vbCrLf
      strCode += vbCrLf
      strCode += "$('#" & txtBtnName.Text & "').attr('disabled', true);" & vbCrLf
      strCode += "objAjax.clearParam();" & vbCrLf
      strCode += "objAjax.execAddParaBase('@BtnID@');" & vbCrLf
      strCode += "objAjax.execAddParaOther(1, lKey);" & vbCrLf
      strCode += "objAjax.execAddParaOther(2, oRet.mtLocationNo)" & vbCrLf
      strCode += "objAjax.execAddParaOther(3, oRet.txtMoveNote)" & vbCrLf
      strCode += "if (objAjax.execAllOperate())" & vbCrLf
      strCode += "{" & vbCrLf
      strCode += "  if (objAjax.execGetResult())" & vbCrLf
      strCode += "   {" & vbCrLf
      strCode += "       ExtMsgAlert(""@DBCap(1100024)@"",""@DBCap(7009034)@"");" & vbCrLf
      strCode += "       $('#" & txtBtnName.Text & "').attr('disabled', false);" & vbCrLf
      strCode += "   }" & vbCrLf
      strCode += "   else{" & vbCrLf
      strCode += "       ExtMsgAlert(""@DBCap(1100024)@"", objAjax.execGetError());" & vbCrLf
      strCode += "       $('#" & txtBtnName.Text & "').attr('disabled', false);}" & vbCrLf
      strCode += "}" & vbCrLf
      strCode += "}" & vbCrLf
      txtFunctionBody.Text = strCode
   End Sub

#End Region

	Private Sub RichTextBox2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RichTextBox2.TextChanged

	End Sub

	Private Sub TabPage5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabPage5.Click

	End Sub

   ''' <summary>
   ''' Generates a loop that sends one AJAX call per selected key. It stops at the first failure,
   ''' enabling the button again, and shows the success caption only after all calls succeed.
   ''' ListBtnType 4 switches to the fixed DoOpDel() name, the delete captions and per-row
   ''' DeleteRow.
   ''' </summary>
   Private Sub BtnJSDeleteMulti_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnJSDeleteMulti.Click
      If MsgBox("确实要使用基础代码?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
         Return
      End If
      Dim strCode As String = ""
      Dim strFuncName As String
      Dim strCapA As String
      Dim strCapB As String
      strCapA = "@DBCap(1100045)@"
      strCapB = "@DBCap(7009034)@" '操作成功！
      strFuncName = txtFunctionName.Text
      If oFormListBtn.ListBtnType = 4 Then
         strFuncName = "DoOpDel()"
         strCapA = "@DBCap(1000402)@"
         strCapB = "@DBCap(7030005)@"   '删除成功！
      End If
      strCode += "function " & strFuncName & vbCrLf
      strCode += "{Ext.Msg.confirm(""@DBCap(1100024)@"",""" & strCapA & """,function(btn){if(btn==""yes""){" & vbCrLf
      strCode += "var strKeyIDs=new String(GetMulSelIDs());" & vbCrLf
      strCode += "if (strKeyIDs.length==0)return;" & vbCrLf
      strCode += vbCrLf
      ' Key i is paired with the i-th entry of getSelectedData, so the grid row removed after key
      ' i is the one at that position.
      strCode += "var strIdxs=obj.getSelectedData();" & vbCrLf

      strCode += "$('#" & txtBtnName.Text & "').attr('disabled', true);" & vbCrLf
      strCode += "for(var i=1;i<=SeperateGetCount(strKeyIDs);i++)" & vbCrLf
      strCode += "{" & vbCrLf
      strCode += "var lKey=SeperateGetItem(strKeyIDs,i);" & vbCrLf
      strCode += "var lIdx=SeperateGetItem(strIdxs,i);" & vbCrLf
      strCode += vbCrLf
      strCode += "objAjax.clearParam();" & vbCrLf
      strCode += "objAjax.execAddParaBase('@BtnID@');" & vbCrLf
      strCode += "objAjax.execAddParaOther(1, lKey);" & vbCrLf
      strCode += "if (objAjax.execAllOperate())" & vbCrLf
      strCode += "{" & vbCrLf
      strCode += "  if (objAjax.execGetResult())" & vbCrLf
      strCode += "   {" & vbCrLf
      If oFormListBtn.ListBtnType = 4 Then
         strCode += "       DeleteRow(lIdx);" & vbCrLf
      End If
      strCode += "   }" & vbCrLf
      strCode += "   else{" & vbCrLf
      strCode += "       ExtMsgAlert(""@DBCap(1100024)@"", objAjax.execGetError());" & vbCrLf
      strCode += vbTab & "$('#" & txtBtnName.Text & "').attr('disabled', false);" & vbCrLf
      strCode += vbTab & "return;" & vbCrLf
      strCode += "   }" & vbCrLf
      strCode += "}" & vbCrLf
      strCode += "}" & vbCrLf
      strCode += "$('#" & txtBtnName.Text & "').attr('disabled', false);" & vbCrLf
      strCode += "ExtMsgAlert(""@DBCap(1100024)@"",""" & strCapB & """);" & vbCrLf

      strCode += "}})}" & vbCrLf
      txtFunctionBody.Text = strCode


   End Sub

   ''' <summary>
   ''' Opens the default instance of frmPrvSetAllUser modally, and this form waits until it closes.
   ''' </summary>
   Private Sub BtnPrv_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnPrv.Click
      frmPrvSetAllUser.ShowDialog()

   End Sub
End Class
