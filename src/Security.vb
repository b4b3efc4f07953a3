Imports System.Text
Imports System.IO
Imports System.Security.Cryptography


Public Class Security
    Inherits System.ComponentModel.Component

#Region "New Code"

    Private Shared objRijndaelManaged As RijndaelManaged

    'Required by the Component Designer
    Private components As System.ComponentModel.IContainer

    Shared Sub New()
        objRijndaelManaged = New RijndaelManaged
        With objRijndaelManaged
            .BlockSize = 256
            .Padding = PaddingMode.PKCS7
            .IV = New Byte(31) {}
            .Key = New Byte(31) {}
        End With
    End Sub

    Public Sub New(ByVal Container As System.ComponentModel.IContainer, ByVal psK As String)
        MyClass.New(psK)

        'Required for Windows.Forms Class Composition Designer support
        Container.Add(Me)
    End Sub
    Public Sub New(ByVal psK As String)
        MyBase.New()

        'This call is required by the Component Designer.
        InitializeComponent()

        Try
            If (psK <> _
                "PLACEHOLDER-ACCESS-KEY") Then
                Dim oException As New Exception("Security Error - Invalid " & _
                    "Call to Class")
                Throw oException
            End If
        Catch oException As Exception
            Throw oException
        End Try
    End Sub

    'Component overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If

        MyBase.Dispose(disposing)
    End Sub

    'Required by the Component Designer
    'It can be modified using the Component Designer.  Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        components = New System.ComponentModel.Container
    End Sub

#End Region


#Region "Functions"

    Function Encrypt(ByVal sInString As String) As String

        Dim strResult As String
        Dim byteString() As Byte

        'Check for empty string.
        If sInString = String.Empty Then
            Return sInString
        End If

        ' Create Object
        Dim ObjEncryptor As ICryptoTransform = objRijndaelManaged.CreateEncryptor()
        Dim ObjMemoryStream As New MemoryStream()
        Dim ObjCryptoStream As New CryptoStream(ObjMemoryStream, ObjEncryptor, CryptoStreamMode.Write)
        Dim ObjStreamWriter As New StreamWriter(ObjCryptoStream)
        Try
            ' Save User input
            ObjStreamWriter.Write(sInString)
            ObjStreamWriter.Flush()
            ObjCryptoStream.FlushFinalBlock()
            ' Get Encrypted Content out of Memory Stream
            ObjMemoryStream.Position = 0
            byteString = New Byte(CType(ObjMemoryStream.Length, Integer)) {}
            ObjMemoryStream.Read(byteString, 0, ObjMemoryStream.Length)
            ' Convert to Base64-String
            strResult = Convert.ToBase64String(byteString)

        Catch oException As Exception
            Throw oException
        Finally
            ' Clean up
            ObjStreamWriter.Close()
            ObjCryptoStream.Close()
            ObjMemoryStream.Close()
        End Try
        Encrypt = strResult


    End Function

    Public Function EncryptOneWay(ByVal sInString As String) As String

        Try
            ' Create Object
            Dim objSHA1 As New SHA1CryptoServiceProvider
            Dim byteString() As Byte
            Dim byteResult() As Byte
            ' Generate Hash
            byteString = Encoding.UTF8.GetBytes(sInString)
            byteResult = objSHA1.ComputeHash(byteString)
            ' Convert to Base64-String
            EncryptOneWay = Convert.ToBase64String(byteResult)

        Catch oException As Exception
            Throw oException
        End Try

    End Function

    Function Decrypt(ByVal sInString As String) As String

        Dim byteString() As Byte
        Dim strResult As String

        'Check for empty string.

        If sInString = String.Empty Then
            Return sInString
        End If

        ' Convert from Base64-String to Byte-Array
        byteString = Convert.FromBase64String(sInString)
        ' Prepare Memory and Crypto Stream for decrypting
        Dim ObjMemoryStream As New MemoryStream()
        Dim ObjCryptoStream As CryptoStream
        Try
            ' Decrypt the Content of the Memory Stream into Byte-Array
            Dim ObjDecryptor As ICryptoTransform = objRijndaelManaged.CreateDecryptor()
            ObjCryptoStream = New CryptoStream(ObjMemoryStream, ObjDecryptor, CryptoStreamMode.Write)
            ObjCryptoStream.Write(byteString, 0, byteString.Length - 1)
            ObjCryptoStream.FlushFinalBlock()
            ' Convert Byte-Array to String
            ObjMemoryStream.Position = 0
            Dim Length As Integer = CType(ObjMemoryStream.Length, Integer)
            ReDim byteString(Length - 1)
            ObjMemoryStream.Read(byteString, 0, Length)

            strResult = Encoding.UTF8.GetString(byteString)

        Catch oException As Exception
            Throw oException
        Finally
            ' Clean up
            ObjCryptoStream.Close()
            ObjMemoryStream.Close()
        End Try

        Decrypt = strResult

    End Function

#End Region

End Class
