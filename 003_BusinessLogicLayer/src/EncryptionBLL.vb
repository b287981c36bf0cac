Imports System.Text
Imports System.Security
Imports System.Resources
Public Class EncryptionBLL

#Region "Class Variables"

    Dim key As Byte() = New Byte(-1) {}

    Dim IV As Byte() = New Byte(7) {&H12, &H34, &H56, &H78, &H90, &HAB, &HCD, &HEF}

#End Region

#Region "function"

#Region "Decrypt Data"
    ''' <summary>
    ''' Reverses Encryptdata by Base64-decoding the input and turning the UTF-8 bytes back into
    ''' text; "QUI=" gives "AB". Input that is not valid Base64 throws FormatException, and an empty
    ''' string yields an empty result.
    ''' </summary>
    Public Function Decryptdata(ByVal encryptID As String) As String

        Dim UTF8 As New System.Text.UTF8Encoding()


        Dim decoder As System.Text.Decoder = UTF8.GetDecoder()


        Dim enc() As Byte = Convert.FromBase64String(encryptID)
        Dim charCount As Integer = decoder.GetCharCount(enc, 0, enc.Length)


        Dim dataB(charCount - 1) As Char
        decoder.GetChars(enc, 0, enc.Length, dataB, 0)

        Return dataB
    End Function

#End Region

#Region "Encrypy Data"

    ''' <summary>
    ''' Returns the Base64 form of the UTF-8 bytes, so "AB" becomes "QUI=". A Nothing argument
    ''' throws at ID.Length.
    ''' </summary>
    Public Function Encryptdata(ByVal ID As String) As String

        Dim data() As Byte = New Byte(ID.Length - 1) {}


        data = System.Text.Encoding.UTF8.GetBytes(ID)
        Return Convert.ToBase64String(data)

    End Function

#End Region

#End Region

End Class
