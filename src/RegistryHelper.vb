' Translates between GUIDs and the packed form Windows Installer uses for registry key and value
' names. It reads the UpgradeCodes key under HKLM to go from an upgrade code to its installed
' product codes, or back. Packing drops the dashes and reverses the characters of each chunk in
' GuidRegistryFormatPattern. That transform is its own inverse, so the single Reverse helper
' serves both directions.
Imports System.Text
Imports Microsoft.Win32

Partial Friend Module Geral

    Friend NotInheritable Class RegistryHelper
        Private Const UpgradeCodeRegistryKey As String = "SOFTWARE\Microsoft\Windows\CurrentVersion\Installer\UpgradeCodes"
        ''' <summary>
        ''' Chunk lengths sum to 32: the first three GUID groups are reversed whole, then each of
        ''' the remaining eight bytes has its two hex digits swapped.
        ''' </summary>
        Private Shared ReadOnly GuidRegistryFormatPattern As Integer() = {8, 4, 4, 2, 2, 2, 2, 2, 2, 2, 2}

        ''' <summary>
        ''' Returns False when no key exists for the packed upgrade code. Otherwise it appends one
        ''' GUID per value name under that key to the caller's list, which must already exist, and
        ''' returns True even if no names were found. A value name that is not 32 characters throws
        ''' FormatException.
        ''' </summary>
        Public Shared Function UpgradeCodeInstalado(ByVal upgradeCode As Guid, ByRef productCodesInstalados As List(Of Guid)) As Boolean
            Dim parsedUpgradeCode As String = ConvertToRegistryFormat(upgradeCode)
            ' Opens the 64-bit view explicitly so the lookup is not redirected to WOW6432Node when
            ' running as a 32-bit process.
            Using registryBaseKey As RegistryKey = RegistryKey.OpenBaseKey(RegistryHive.LocalMachine, RegistryView.Registry64)
                Using subKey As RegistryKey = registryBaseKey.OpenSubKey(UpgradeCodeRegistryKey + "\" + parsedUpgradeCode.ToUpper + "\")

                    If subKey Is Nothing Then
                        Return False
                    Else
                        For Each productCode As String In subKey.GetValueNames
                            productCodesInstalados.Add(ConvertFromRegistryFormat(productCode))
                        Next
                    End If
                End Using
            End Using
            Return True
        End Function

        ''' <summary>
        ''' Scans every upgrade-code subkey and returns the first whose value names contain the
        ''' packed product code, compared case-insensitively because Guid.ToString yields lowercase
        ''' hex. Returns Nothing when the root key is missing or nothing matches. Unlike
        ''' UpgradeCodeInstalado, this opens the default registry view for the process bitness.
        ''' </summary>
        Public Shared Function GetUpgradeCode(productCode As Guid) As Guid?
            Dim parsedProductCode = ConvertToRegistryFormat(productCode)
            Using upgradeCodeKey = Registry.LocalMachine.OpenSubKey(UpgradeCodeRegistryKey)
                If upgradeCodeKey Is Nothing Then
                    Return Nothing
                End If
                For Each subKeyName In upgradeCodeKey.GetSubKeyNames()
                    Using subKey = upgradeCodeKey.OpenSubKey(subKeyName)
                        If subKey IsNot Nothing Then
                            If subKey.GetValueNames().Any(Function(s) s.IndexOf(parsedProductCode, StringComparison.OrdinalIgnoreCase) >= 0) Then
                                ' The key's Name is the full path starting at HKEY_LOCAL_MACHINE,
                                ' so its last segment is the packed upgrade code.
                                Dim upgradeCode = subKey.Name.Split("\"c).LastOrDefault()
                                Return ConvertFromRegistryFormat(upgradeCode)
                            End If
                        End If
                    End Using
                Next
                Return Nothing
            End Using
        End Function

        Public Shared Function ConvertToRegistryFormat(code As Guid) As String
            Return Reverse(code, GuidRegistryFormatPattern)
        End Function
        ''' <summary>
        ''' Rejects anything not exactly 32 characters before unpacking; Guid.Parse then accepts the
        ''' dashless 32-digit result.
        ''' </summary>
        Public Shared Function ConvertFromRegistryFormat(registryCode As String) As Guid
            If registryCode Is Nothing OrElse registryCode.Length <> 32 Then
                Throw New FormatException("ProductCode inválido.")
            End If
            registryCode = Reverse(registryCode, GuidRegistryFormatPattern)
            Return Guid.Parse(registryCode)
        End Function
        ''' <summary>
        ''' Example: 12345678-abcd-ef01-2345-6789abcdef01 loses its dashes. Then 12345678, abcd and
        ''' ef01 become 87654321, dcba and 10fe, and the pairs 23, 45 … 01 become 32, 54 … 10.
        ''' Substring throws if the stripped text is shorter than 32 characters.
        ''' </summary>
        Private Shared Function Reverse(value As Object, ParamArray pattern As Integer()) As String
            Dim newValue As String = value.ToString().Replace("-", "")
            Dim sb As New StringBuilder()
            Dim index As Integer = 0
            For Each i As Integer In pattern
                sb.Append(newValue.Substring(index, i).Reverse.ToArray)
                index += i
            Next
            Return sb.ToString()
        End Function

    End Class
End Module
