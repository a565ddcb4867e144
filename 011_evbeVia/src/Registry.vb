''' <summary>
''' Checks, reads and deletes keys under HKEY_LOCAL_MACHINE, and each method catches exceptions and
''' reduces the outcome to a plain return value.
''' </summary>
Public Class Registry

    Public Function LocalMachineKeyExists(keyname As String) As Boolean

        Dim Result As Boolean = False

        Try

            Dim Key As Microsoft.Win32.RegistryKey = My.Computer.Registry.LocalMachine.OpenSubKey(keyname)

            ' OpenSubKey returns Nothing for an absent key, so the result is True only when the
            ' key actually opened.
            Result = Not IsNothing(Key)

            If Key IsNot Nothing Then Key.Close()

        Catch ex As Exception

        Finally

        End Try

        Return Result


    End Function


    Public Function LocalMachineKeyGetValue(keyname As String, defaultvalue As String) As String

        Dim Result As String = String.Empty

        Try

            ' keyname is the value's path under HKEY_LOCAL_MACHINE (key path\value name). An absent
            ' value gives defaultvalue, and an exception (such as a missing key) gives "".
            Dim i As Integer = keyname.LastIndexOf("\")
            ' For "Software\App\Path" this opens "Software\App" and reads the value "Path". With
            ' no backslash, i is -1, the key path is empty and the whole name is the value name.
            Using Key As Microsoft.Win32.RegistryKey = My.Computer.Registry.LocalMachine.OpenSubKey(keyname.Substring(0, Math.Max(i, 0)))
                Result = Key.GetValue(keyname.Substring(i + 1), defaultvalue)
            End Using

        Catch ex As Exception

        Finally

        End Try


        Return Result

    End Function

    Public Function LocalMachineKeyDelete(keyname) As Boolean

        Dim Result As Boolean = True

        Try

            My.Computer.Registry.LocalMachine.DeleteSubKey(keyname)

        Catch ex As Exception

            ' A missing key, a key that still has subkeys or denied access all give False.
            Result = False

        Finally

        End Try


        Return Result

    End Function


End Class
