' Stand-in for the ADODB COM library: ADO Stream (text), the target of Recordset.Save.
' It stands in a module, so that in a file importing both System.IO and ADODB the name Stream
' stays System.IO.Stream, while ADODB.Stream still names this class.
Public Module StreamModule
    Public Class Stream
        Private m_strText As String = ""
        Friend Position As Integer

        Friend Sub WriteText(ByVal Data As String)
            m_strText = m_strText.Substring(0, Position) & Data
            Position = m_strText.Length
        End Sub

        ' NumChars -1 (adReadAll) reads to the end.
        Public Function ReadText(Optional ByVal NumChars As Integer = -1) As String
            Dim n As Integer = If(NumChars < 0, m_strText.Length - Position, Math.Min(NumChars, m_strText.Length - Position))
            Dim s As String = m_strText.Substring(Position, n)
            Position += n
            Return s
        End Function
    End Class
End Module
