' Provides two reversible DES string ciphers and a signature string from a native library.
' Sys_Encrypt and Sys_Decrypt take the key from the caller and use hex text. Sys_OAEncrypt and
' Sys_OADecrypt share a fixed key and IV and use Base64, so each pair only reverses its own
' output. Each of the five string functions returns an empty string on an exception, and all but
' Sys_OAEncrypt log it through G_WriteDebug.
Option Explicit On
Option Strict Off

Imports System.DateTime
Imports System.Data.SqlClient
Imports System.DirectoryServices
Imports StackExchange.Redis
Imports Newtonsoft.Json
Imports System.Management
Imports System.IO
Imports Common
Imports System.Security.Cryptography
Imports System.Text
Module modCrypt
    ''' <summary>
    ''' strRet is passed by reference so the DLL can return text in it; Sys_PrintEncrypt treats a
    ''' result of 1 as success.
    ''' </summary>
    Public Declare Function GetSysPara Lib "GardeLia.dll" (ByVal lType As Integer, ByVal strPara As String, ByVal strSubPara As String, ByRef strRet As String) As Integer

#Region "加密去密函数设定"
    ''' <summary>
    ''' 加密代码 
    ''' </summary>
    ''' <param name="pToEncrypt"></param>
    ''' <param name="sKey"></param>
    ''' <returns></returns>
    ''' <remarks>DES加密，结果以十六进制字符串返回</remarks>
    Public Function Sys_Encrypt(ByVal pToEncrypt As String, ByVal sKey As String) As String
        'DES加密，使用传入的密钥
        Try
            Dim des As New DESCryptoServiceProvider()
            '把字符串放入byte数组 
            Dim inputByteArray() As Byte
            ' Encoding.Default depends on the runtime and machine, and Sys_Decrypt must decode
            ' with the same encoding.
            inputByteArray = Encoding.Default.GetBytes(pToEncrypt)
            '建立加密对象的密钥和偏移量，使得解密的时候也是用这组密码
            des.Key = ASCIIEncoding.ASCII.GetBytes(sKey)
            des.IV = ASCIIEncoding.ASCII.GetBytes(sKey)
            Dim ms As New System.IO.MemoryStream()
            Dim cs As New CryptoStream(ms, des.CreateEncryptor(), CryptoStreamMode.Write)
            cs.Write(inputByteArray, 0, inputByteArray.Length)
            cs.FlushFinalBlock()
            Dim b As Byte
            Dim ret As New StringBuilder()
            ' Two uppercase hex digits per byte; with the default PKCS7 padding a 5-byte plaintext
            ' fills one 8-byte block and gives 16 characters.
            For Each b In ms.ToArray
                ret.AppendFormat("{0:X2}", b)
            Next
            Return ret.ToString()
        Catch ex As Exception
            G_WriteDebug("CYPT-0", ex.Message)
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' 密码去密
    ''' </summary>
    ''' <param name="pToDecrypt"></param>
    ''' <param name="sKey"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Sys_Decrypt(ByVal pToDecrypt As String, ByVal sKey As String) As String
        Try
            'DES解密
            Dim des As New DESCryptoServiceProvider()
            '把字符串放入byte数组
            Dim byte1 As Integer
            Dim inputByteArray() As Byte
            Dim ibAr As Integer
            ' The byte count is half the hex length: 16 characters give ibAr 7, an 8-byte array
            ' filled from base-16 pairs.
            ibAr = CType(pToDecrypt.Length / 2 - 1, Integer)
            ReDim inputByteArray(ibAr)
            Dim x As Integer
            For x = 0 To ibAr
                byte1 = Convert.ToInt32(pToDecrypt.Substring(x * 2, 2), 16)
                inputByteArray(x) = CType(byte1, Byte)
            Next
            '建立加密对象的密钥和偏移量，此值重要，使得解密的时候也是用这组密码
            des.Key = ASCIIEncoding.ASCII.GetBytes(sKey)
            des.IV = ASCIIEncoding.ASCII.GetBytes(sKey)
            Dim ms As New System.IO.MemoryStream()
            Dim cs As New CryptoStream(ms, des.CreateDecryptor(), CryptoStreamMode.Write)
            cs.Write(inputByteArray, 0, inputByteArray.Length)
            cs.FlushFinalBlock()
            ' A wrong key or damaged input normally fails the padding check in FlushFinalBlock and
            ' lands in the Catch.
            Return Encoding.Default.GetString(ms.ToArray)
        Catch ex As Exception
            G_WriteDebug("CYPT-1", ex.Message)
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' 获取打印签名的加密串
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Sys_PrintEncrypt() As String
        '获取打印签名的加密串
        Try
            ' The preset text is the buffer's starting content. Whatever the call leaves there is
            ' returned whether or not lRet is 1, and only other results are logged.
            Dim strRet As String = "12345678123456781234567812345678"
            Dim lRet As Integer
            lRet = GetSysPara(888888, "", "", strRet)
            If lRet = 1 Then
                Return strRet
            Else
                G_WriteDebug("AWReport", "返回值错误!")
                Return strRet
            End If
        Catch ex As Exception
            ' A missing DLL or entry point throws here.
            G_WriteDebug("AWReport", "请检查文件GardeLia.dll是否存在!" + ex.Message)
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' 机智签加密算法
    ''' </summary>
    ''' <param name="strToEncrypt"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Sys_OAEncrypt(ByVal strToEncrypt As String) As String
        'OA传递单据参数
        Try
            Dim pToEncrypt As String = strToEncrypt
            Dim ivByteOA() As Byte
            Dim oDESOA As New DESCryptoServiceProvider
            Dim csOA As CryptoStream
            ReDim ivByteOA(7)
            '偏移量
            ivByteOA(0) = &H12
            ivByteOA(1) = &H34
            ivByteOA(2) = &H56
            ivByteOA(3) = &H78
            ivByteOA(4) = &H90
            ivByteOA(5) = &HAB
            ivByteOA(6) = &HCD
            ivByteOA(7) = &HEF
            ' byKeyOA holds the UTF-8 plaintext, not a key; the key and IV bytes must match
            ' Sys_OADecrypt exactly.
            Dim byKeyOA() As Byte = System.Text.Encoding.UTF8.GetBytes(pToEncrypt)
            oDESOA.Key = System.Text.Encoding.UTF8.GetBytes("CHANGEME")
            oDESOA.IV = ivByteOA
            Dim msOA As New MemoryStream
            csOA = New CryptoStream(msOA, oDESOA.CreateEncryptor(), CryptoStreamMode.Write)
            csOA.Write(byKeyOA, 0, byKeyOA.Length)
            csOA.FlushFinalBlock()
            Return System.Convert.ToBase64String(msOA.ToArray())
        Catch ex As Exception
            ' Failures here are not logged.
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' 机智签解密
    ''' </summary>
    ''' <param name="strToEncrypt"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Sys_OADecrypt(ByVal strToEncrypt As String) As String
        Try
            Dim ivByteOA() As Byte
            Dim oDESOA As New DESCryptoServiceProvider
            Dim csOA As CryptoStream
            ReDim ivByteOA(7)
            '偏移量
            ivByteOA(0) = &H12
            ivByteOA(1) = &H34
            ivByteOA(2) = &H56
            ivByteOA(3) = &H78
            ivByteOA(4) = &H90
            ivByteOA(5) = &HAB
            ivByteOA(6) = &HCD
            ivByteOA(7) = &HEF
            oDESOA.Key = System.Text.Encoding.UTF8.GetBytes("CHANGEME")
            oDESOA.IV = ivByteOA
            Dim msOA As New MemoryStream
            csOA = New CryptoStream(msOA, oDESOA.CreateDecryptor(), CryptoStreamMode.Write)
            ' The input is Base64-decoded once for the data and again for its length; invalid
            ' Base64 throws FormatException, logged as CYPT-3.
            csOA.Write(System.Convert.FromBase64String(strToEncrypt), 0, System.Convert.FromBase64String(strToEncrypt).Length)
            csOA.FlushFinalBlock()
            Return System.Text.Encoding.UTF8.GetString(msOA.ToArray())
        Catch ex As Exception
            G_WriteDebug("CYPT-3", ex.Message)
            Return ""
        End Try
    End Function
#End Region


End Module
