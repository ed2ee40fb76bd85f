' Shared helpers: a fallback for null database values, uppercase hex MD5 and SHA-1 digests of a
' file's contents, a check of whether the current Windows identity is in the Administrators role,
' and a formatter that turns a byte count into a binary-unit string. The methods are independent
' and keep no state apart from the common-data folder path.
Imports System.Security.Cryptography
Imports System.Security.Principal

Partial Friend Module Geral
    ''' <summary>
    ''' Folder under the machine-wide application data directory; it ends with a backslash so file
    ''' names can be appended directly.
    ''' </summary>
    Public pastaComum As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\VALVIVEX\Instalador\"
    ''' <summary>
    ''' Returns the fallback when the value is Nothing or DBNull, so database fields can be used
    ''' without null checks; any other value, including an empty string or zero, passes through
    ''' unchanged.
    ''' </summary>
    Public Function valorNulo(vntValor As Object, vntValorValido As Object) As Object
        If vntValor Is DBNull.Value OrElse vntValor Is Nothing Then
            Return vntValorValido
        Else
            Return vntValor
        End If
    End Function

    ''' <summary>
    ''' Streams the file through MD5 and returns 32 uppercase hex digits with BitConverter's dashes
    ''' removed; a missing or locked file throws from OpenRead.
    ''' </summary>
    Public Function retornaMD5Arquivo(arquivo As String) As String
        Using algoritmoMD5 As MD5 = MD5.Create()
            Using stream As System.IO.FileStream = System.IO.File.OpenRead(arquivo)
                Return BitConverter.ToString(algoritmoMD5.ComputeHash(stream)).Replace("-", String.Empty).ToUpper
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Works like the MD5 helper but yields 40 hex digits.
    ''' </summary>
    Public Function retornaSHA1Arquivo(arquivo As String) As String
        Using algoritmoSHA1 As SHA1 = SHA1.Create()
            Using stream As System.IO.FileStream = System.IO.File.OpenRead(arquivo)
                Return BitConverter.ToString(algoritmoSHA1.ComputeHash(stream)).Replace("-", String.Empty).ToUpper
            End Using
        End Using
    End Function

    ''' <summary>
    ''' IsInRole checks the current process token, so under UAC a non-elevated administrator gets
    ''' False.
    ''' </summary>
    Public Function souAdmin() As Boolean
        Dim identity As WindowsIdentity = WindowsIdentity.GetCurrent()
        Dim principal As New WindowsPrincipal(identity)
        Return principal.IsInRole(WindowsBuiltInRole.Administrator)

    End Function

    ''' <summary>
    ''' Picks the unit from the absolute value, shifts the signed value ten bits short of that unit,
    ''' then divides by 1024 so up to three decimals survive. For example, 1536 is at least 0x400,
    ''' stays 1536 and prints 1.5 KB, while 3145728 is at least 0x100000, shifts to 3072 and prints
    ''' 3 MB. Below 1024 the count prints whole with a B suffix, and the decimal separator follows
    ''' the current culture.
    ''' </summary>
    Function PegaBytesLegivel(i As Long) As String
        Dim valorAbsoluto As Long = If(i < 0, -i, i)
        Dim sufixo As String
        Dim leitura As Double
        If valorAbsoluto >= &H1000000000000000L Then
            sufixo = "EB"
            leitura = (i >> 50)
        ElseIf valorAbsoluto >= &H4000000000000L Then
            sufixo = "PB"
            leitura = (i >> 40)
        ElseIf valorAbsoluto >= &H10000000000L Then
            sufixo = "TB"
            leitura = (i >> 30)
        ElseIf valorAbsoluto >= &H40000000 Then
            sufixo = "GB"
            leitura = (i >> 20)
        ElseIf valorAbsoluto >= &H100000 Then
            sufixo = "MB"
            leitura = (i >> 10)
        ElseIf valorAbsoluto >= &H400 Then
            sufixo = "KB"
            leitura = i
        Else
            Return i.ToString("0 B")
        End If
        leitura /= 1024
        Return leitura.ToString("0.### ") & sufixo
    End Function

End Module
