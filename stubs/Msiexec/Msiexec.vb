' Stand-in for Windows Installer (msiexec.exe), which does not exist here. "/i PACKAGE" installs a
' package the way the update assistant sees an install: it creates in HKLM the registry key that
' the package file names on its first line. A missing or unreadable package exits non-zero and
' registers nothing.
Imports Microsoft.Win32

Module Msiexec
    Function Main(ByVal Argumente() As String) As Integer
        If Argumente.Length <> 2 OrElse LCase(Argumente(0)) <> "/i" Then
            Console.Error.WriteLine("Aufruf: Msiexec.exe /i PAKET")
            Return 1639
        End If

        Dim Schluessel As String
        Try
            Schluessel = IO.File.ReadAllLines(Argumente(1))(0).Trim
            If Schluessel = "" Then Throw New IO.InvalidDataException("Das Paket nennt keinen Registrierungsschlüssel.")
        Catch ex As Exception
            Console.Error.WriteLine("Das Paket " & Argumente(1) & " konnte nicht geöffnet werden: " & ex.Message)
            Return 1619
        End Try

        Registry.LocalMachine.CreateSubKey(Schluessel).Close()
        Console.WriteLine("Installiert: HKLM\" & Schluessel)
        Return 0
    End Function
End Module
