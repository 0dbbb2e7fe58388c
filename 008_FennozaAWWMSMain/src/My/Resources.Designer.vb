Option Strict Off
Option Explicit On

Namespace My.Resources

    ''' <summary>
    ''' The project's image resources (button pictures of frmCfmWMSDel). Each is a PNG under
    ''' My\Resources embedded as Fennoza.AWWMSMain.&lt;name&gt;.png and read once on first use.
    ''' </summary>
    Friend Module Resources
        Private oImages As New System.Collections.Generic.Dictionary(Of String, System.Drawing.Bitmap)

        Private Function SubGetImage(ByVal strName As String) As System.Drawing.Bitmap
            SyncLock oImages
                If Not oImages.ContainsKey(strName) Then
                    Using oStream As System.IO.Stream = GetType(Resources).Assembly.GetManifestResourceStream("Fennoza.AWWMSMain." & strName & ".png")
                        oImages(strName) = New System.Drawing.Bitmap(oStream)
                    End Using
                End If
                Return oImages(strName)
            End SyncLock
        End Function

        Friend ReadOnly Property dataadd64() As System.Drawing.Bitmap
            Get
                Return SubGetImage("dataadd64")
            End Get
        End Property

        Friend ReadOnly Property datasearch() As System.Drawing.Bitmap
            Get
                Return SubGetImage("datasearch")
            End Get
        End Property
    End Module
End Namespace
