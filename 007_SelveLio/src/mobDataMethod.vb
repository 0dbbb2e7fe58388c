''' <summary>
''' Module whose only function, MakeFieldNumber, always returns an empty string.
''' </summary>
Module mobDataMethod

    Public Function MakeFieldNumber() As String
        MakeFieldNumber = ""
    End Function

End Module
