' Stand-in for ADODB.Stream (Microsoft ActiveX Data Objects): a byte stream that text is written
' into in a named character set, over System.Text.Encoding. As in ADO, a text write into an empty
' stream begins with the character set's byte-order mark.
Namespace ADODB
    Public Class Stream
        Private Data As IO.MemoryStream
        Public [Type] As Integer
        Public Charset As String = "Unicode"

        Public Sub Open()
            Data = New IO.MemoryStream()
        End Sub

        Public Sub WriteText(ByVal Text As String)
            Dim Enc = System.Text.Encoding.GetEncoding(Charset)
            If Data.Length = 0 Then
                Dim Preamble = Enc.GetPreamble()
                Data.Write(Preamble, 0, Preamble.Length)
            End If
            Dim Bytes = Enc.GetBytes(Text)
            Data.Write(Bytes, 0, Bytes.Length)
        End Sub

        Public Property Position As Integer
            Get
                Return CInt(Data.Position)
            End Get
            Set(ByVal value As Integer)
                Data.Position = value
            End Set
        End Property

        Public Function Read() As Byte()
            Dim Bytes(CInt(Data.Length - Data.Position) - 1) As Byte
            Data.Read(Bytes, 0, Bytes.Length)
            Return Bytes
        End Function

        Public Sub Close()
            Data.Dispose()
        End Sub
    End Class
End Namespace
