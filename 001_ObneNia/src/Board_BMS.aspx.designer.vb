Option Strict On
Option Explicit On


Partial Public Class BoardBMS

    Public lARAging0 As Decimal

    Public lARAging30 As Decimal

    Public lARAging60 As Decimal

    Public lARAging90 As Decimal

    Public lARAging120 As Decimal

    Public lAging0 As Decimal

    Public lAging30 As Decimal

    Public lAging60 As Decimal

    Public lAging90 As Decimal

    Public lAging120 As Decimal

    Public lAPAging0 As Decimal

    Public lAPAging30 As Decimal

    Public lAPAging60 As Decimal

    Public lAPAging90 As Decimal

    Public lAPAging120 As Decimal

    Public lARmoney1 As Decimal

    Public lAPmoney1 As Decimal

    Public lGrossMargin1 As Decimal

    Public lARmoney2 As Decimal

    Public lAPmoney2 As Decimal

    Public lGrossMargin2 As Decimal

    Public lARmoney3 As Decimal

    Public lAPmoney3 As Decimal

    Public lGrossMargin3 As Decimal

    Public lARmoney4 As Decimal

    Public lAPmoney4 As Decimal

    Public lGrossMargin4 As Decimal

    Public lARmoney5 As Decimal

    Public lAPmoney5 As Decimal

    Public lGrossMargin5 As Decimal

    Public lARmoney6 As Decimal

    Public lAPmoney6 As Decimal

    Public lGrossMargin6 As Decimal

    Public ldARmoney1 As Decimal

    Public ldAPmoney1 As Decimal

    Public ldGrossMargin1 As Decimal

    Public ldARmoney2 As Decimal

    Public ldAPmoney2 As Decimal

    Public ldGrossMargin2 As Decimal

    Public ldARmoney3 As Decimal

    Public ldAPmoney3 As Decimal

    Public ldGrossMargin3 As Decimal

    Public ldARmoney4 As Decimal

    Public ldAPmoney4 As Decimal

    Public ldGrossMargin4 As Decimal

    Public ldARmoney5 As Decimal

    Public ldAPmoney5 As Decimal

    Public ldGrossMargin5 As Decimal

    Public ldARmoney6 As Decimal

    Public ldAPmoney6 As Decimal

    Public ldGrossMargin6 As Decimal

    Public ldARmoney7 As Decimal

    Public ldAPmoney7 As Decimal

    Public ldGrossMargin7 As Decimal

    Public strDay1 As String = ""

    Public strDay2 As String = ""

    Public strDay3 As String = ""

    Public strDay4 As String = ""

    Public strDay5 As String = ""

    Public strDay6 As String = ""

    Public strDay7 As String = ""
End Class
