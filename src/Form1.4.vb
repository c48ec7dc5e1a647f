' Detects which .NET Framework versions are present by scanning version-named folders in four
' places: the Windows Framework and Framework64 directories, and the Reference Assemblies folders
' under Program Files and Program Files (x86). Each folder name is reduced to a digit string, and
' its leading digits are compared against thresholds to set the form's Net35, Net40, Net461 and
' NetGreatthan46 flags. The flags are only ever set to True here, never cleared, so they
' accumulate across all four scans and across repeated calls.
Imports System.IO
Imports System.IO.Compression
Imports System.Web
Imports System.Math
Imports Bytescout.PDFExtractor
Imports System.Data.Odbc
Imports System.Runtime
Imports System.Drawing.Imaging
Imports ThoughtWorks.QRCode.Codec
Imports ThoughtWorks.QRCode.Codec.Ecc
Imports ThoughtWorks.QRCode.Codec.Util
Imports System.IO.Path
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Imports System.Security.Cryptography
Imports System.Security.Cryptography.Xml
Imports System.Security.Permissions
Imports System.Net.Sockets
Imports System.Runtime.InteropServices
Imports System.Threading.Thread
Imports System.Data.OleDb
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Management


Partial Public Class Form1
    Inherits System.Windows.Forms.Form


    Private Function IsMSFrameworkInstalled() As Boolean

        Dim sPath As String = Environ("windir") & "\Microsoft.NET\Framework"
        Dim sVersion As String = ""

        For Each d As String In Directory.GetDirectories(sPath)

            sVersion = ""
            Dim iPointer As Integer = 0

            ' Takes the last path segment and keeps its digits: "v4.0.30319" becomes "v4.0.3"
            ' after Left 6, "4.0.3" after dropping the leading character, and "403" once the dots
            ' are removed.
            iPointer = InStrRev(d, Path.DirectorySeparatorChar)
            sVersion = Mid(d, iPointer + 1)

            ' Once reached, this stays in force for the rest of the function, so a later failing
            ' statement is skipped and the scan carries on.
            On Error Resume Next
            sVersion = Strings.Left(sVersion, 6)
            sVersion = Mid(sVersion, 2)
            sVersion = Replace(sVersion, ".", "")

            ' Val gives 0 for a name with no leading digits, so such folders fail the
            ' greater-than-10 test and are ignored; "v3.5" gives 35 and "v2.0.50727" gives 205.
            Dim iVersion As Integer = Val(sVersion)

            'Get the installed framework version.
            If iVersion > 10 Then
                ' The integer is turned back into text and only its first two or three digits are
                ' compared, so 403 yields 40 (Net35 and Net40 set) while 205 yields 20 and sets
                ' nothing.
                If Val(Strings.Left(iVersion, 2)) >= 35 Then
                    Me.Net35 = True
                End If
                If Val(Strings.Left(iVersion, 2)) >= 40 Then
                    Me.Net40 = True
                End If
                ' The three-digit prefix tells 4.6.1 (461) apart from 4.6, whose value 46 stays
                ' "46" under Left 3 and so stays below 461.
                If Val(Strings.Left(iVersion, 3)) >= 461 Then
                    Me.Net461 = True
                End If
                If Val(Strings.Left(iVersion, 2)) >= 46 Then
                    Me.NetGreatthan46 = True
                End If
            End If
        Next

        ' On a 64 bit machine the x64 files are located in other folder.
        sPath = Environ("windir") & "\Microsoft.NET\Framework64"

        ' Dir returns an empty string when the folder is absent, which skips this scan on machines
        ' without a 64-bit Framework directory.
        If Dir(sPath, FileAttribute.Directory) <> "" Then

            For Each d As String In Directory.GetDirectories(sPath)
                sVersion = ""
                Dim iPointer As Integer = 0

                iPointer = InStrRev(d, "\")
                sVersion = Mid(d, iPointer + 1)

                On Error Resume Next

                sVersion = Strings.Left(sVersion, 6)
                sVersion = Mid(sVersion, 2)
                sVersion = Replace(sVersion, ".", "")

                Dim iVersion As Integer = Val(sVersion)

                If iVersion > 10 Then

                    If Val(Strings.Left(iVersion, 2)) >= 35 Then
                        Me.Net35 = True
                    End If
                    If Val(Strings.Left(iVersion, 2)) >= 40 Then
                        Me.Net40 = True
                    End If
                    If Val(Strings.Left(iVersion, 3)) >= 461 Then
                        Me.Net461 = True
                    End If
                    If Val(Strings.Left(iVersion, 2)) >= 46 Then
                        Me.NetGreatthan46 = True
                    End If

                End If
            Next
        End If

        ' The folders here carry names such as "v4.6.1" or "v4.8".
        sPath = Environ("programfiles") & "\Reference Assemblies\Microsoft\Framework\.NETFramework"
        If Dir(sPath, FileAttribute.Directory) <> "" Then

            For Each d As String In Directory.GetDirectories(sPath)

                sVersion = ""
                Dim iPointer As Integer = 0

                iPointer = InStrRev(d, "\")
                sVersion = Mid(d, iPointer + 1)

                On Error Resume Next

                sVersion = Strings.Left(sVersion, 6)
                sVersion = Mid(sVersion, 2)
                sVersion = Replace(sVersion, ".", "")

                Dim iVersion As Integer = Val(sVersion)

                'Get the installed framework version.
                If iVersion > 10 Then
                    If Val(Strings.Left(iVersion, 2)) >= 35 Then
                        Me.Net35 = True
                    End If
                    If Val(Strings.Left(iVersion, 2)) >= 40 Then
                        Me.Net40 = True
                    End If
                    ' The second test covers short names: "v4.8" becomes 48, whose three-digit
                    ' prefix is below 461 but whose two-digit prefix passes 47. "v4.7.2" gives 472
                    ' and already passes the first test.
                    If Val(Strings.Left(iVersion, 3)) >= 461 Or Val(Strings.Left(iVersion, 2)) >= 47 Then
                        Me.Net461 = True
                    End If
                    If Val(Strings.Left(iVersion, 2)) >= 46 Then
                        Me.NetGreatthan46 = True
                    End If
                End If
            Next
        End If

        ' Keeps only the drive root of the Program Files path, for example "C:\", so the x86
        ' Program Files folder is looked up on that same drive.
        sPath = Environ("programfiles").Substring(0, 3) & "\Program Files (x86)\Reference Assemblies\Microsoft\Framework\.NETFramework"
        If Dir(sPath, FileAttribute.Directory) <> "" Then

            For Each d As String In Directory.GetDirectories(sPath)

                sVersion = ""
                Dim iPointer As Integer = 0

                iPointer = InStrRev(d, "\")
                sVersion = Mid(d, iPointer + 1)

                On Error Resume Next

                sVersion = Strings.Left(sVersion, 6)
                sVersion = Mid(sVersion, 2)
                sVersion = Replace(sVersion, ".", "")

                Dim iVersion As Integer = Val(sVersion)

                'Get the installed framework version.
                If iVersion > 10 Then
                    If Val(Strings.Left(iVersion, 2)) >= 35 Then
                        Me.Net35 = True
                    End If
                    If Val(Strings.Left(iVersion, 2)) >= 40 Then
                        Me.Net40 = True
                    End If
                    If Val(Strings.Left(iVersion, 3)) >= 461 Or Val(Strings.Left(iVersion, 2)) >= 47 Then
                        Me.Net461 = True
                    End If
                    If Val(Strings.Left(iVersion, 2)) >= 46 Then
                        Me.NetGreatthan46 = True
                    End If
                End If
            Next
        End If

        ' The result can be True because of a flag left set by an earlier call, even if this call
        ' found nothing.
        Return Me.Net35 Or Me.Net40 Or Me.Net461 Or Me.NetGreatthan46
    End Function

End Class
