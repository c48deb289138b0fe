Namespace Passwordstate

    Public Class RandomPassword

        Private Shared ReadOnly Generator As System.Security.Cryptography.RandomNumberGenerator = System.Security.Cryptography.RandomNumberGenerator.Create()

        ''' <summary>
        ''' A password of random characters, from a cryptographic random source, of a length from MinLength to MaxLength,
        ''' drawn from the character sets that are switched on, less ExcludeCharacters.
        ''' Word phrases and patterns belong to the password generator policies of the larger program, which this project
        ''' doesn't hold: their arguments are taken and not used.
        ''' </summary>
        Public Shared Function Generate(ByVal RandomCharacters As Boolean, ByVal WordPhrases As Boolean, ByVal MinLength As Integer, ByVal MaxLength As Integer, _
                                        ByVal LowerCase As Boolean, ByVal UpperCase As Boolean, ByVal Numbers As Boolean, ByVal Symbols As Boolean, ByVal Brackets As Boolean, ByVal HigherANSI As Boolean, ByVal ExcludeCharacters As String, _
                                        ByVal UsePattern As Boolean, ByVal Pattern As String, ByVal WordCount As Integer, ByVal WordLength As Integer, ByVal WordCase As String, ByVal WordSeparator As String, _
                                        ByVal PhraseNumbers As Integer, ByVal PhraseSymbols As String, ByVal PhraseLeet As Boolean, ByVal PolicyName As String) As String

            Dim Characters As String = ""
            If LowerCase Then Characters &= "abcdefghijklmnopqrstuvwxyz"
            If UpperCase Then Characters &= "ABCDEFGHIJKLMNOPQRSTUVWXYZ"
            If Numbers Then Characters &= "0123456789"
            If Symbols Then Characters &= "!@#$%^&*-_=+;:,.?~"
            If Brackets Then Characters &= "()[]{}<>"
            If HigherANSI Then
                For Code As Integer = 161 To 255
                    Characters &= ChrW(Code)
                Next
            End If
            For Each Excluded As Char In ExcludeCharacters
                Characters = Characters.Replace(Excluded, "")
            Next

            Dim Password As New System.Text.StringBuilder()
            Dim Length As Integer = MinLength + RandomNumber(MaxLength - MinLength + 1)
            For i As Integer = 1 To Length
                Password.Append(Characters(RandomNumber(Characters.Length)))
            Next
            Return Password.ToString()

        End Function

        ''' <summary>A uniform random number from 0 to Count - 1.</summary>
        Private Shared Function RandomNumber(ByVal Count As Integer) As Integer
            Dim Bytes(3) As Byte
            Dim Limit As UInteger = UInteger.MaxValue - UInteger.MaxValue Mod CUInt(Count)
            Dim Value As UInteger
            Do
                Generator.GetBytes(Bytes)
                Value = BitConverter.ToUInt32(Bytes, 0)
            Loop While Value >= Limit
            Return CInt(Value Mod CUInt(Count))
        End Function

    End Class

End Namespace
