' Stand-in for Windows PowerShell's Appx cmdlets, which can't be had off Windows. It runs
' Get-AppxPackage, Remove-AppxPackage, Get-AppxProvisionedPackage and Remove-AppxProvisionedPackage
' on a package store: the tab-separated text file named by APPX_STORE, else appx-store.tsv beside
' this dll. A line is "User", "OtherUser" or "Provisioned", then the name, then the full name, then
' optionally "NonRemovable". Lines starting with # are comments.
Imports System.Collections.ObjectModel

Public Class PowerShell
    Implements IDisposable

    Private Command As String
    ''' <summary>
    ''' Set when Invoke wrote a non-terminating error, as a failed removal does; Invoke then
    ''' returns without throwing.
    ''' </summary>
    Public ReadOnly Property HadErrors As Boolean
    Private ReadOnly Parameters As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)

    Public Shared Function Create() As PowerShell
        Return New PowerShell()
    End Function

    Public Function AddCommand(cmdlet As String) As PowerShell
        Command = cmdlet
        Return Me
    End Function

    ''' <summary>
    ''' Adds a switch parameter.
    ''' </summary>
    Public Function AddParameter(parameterName As String) As PowerShell
        Return AddParameter(parameterName, True)
    End Function

    Public Function AddParameter(parameterName As String, value As Object) As PowerShell
        Parameters(parameterName) = value
        Return Me
    End Function

    Public Function Invoke() As Collection(Of PSObject)
        Dim storePath As String = Environment.GetEnvironmentVariable("APPX_STORE")
        If String.IsNullOrEmpty(storePath) Then
            storePath = IO.Path.Combine(IO.Path.GetDirectoryName(GetType(PowerShell).Assembly.Location), "appx-store.tsv")
        End If
        Dim lines As List(Of String) = IO.File.ReadAllLines(storePath).ToList()
        Dim result As New Collection(Of PSObject)
        Select Case Command.ToLowerInvariant()
            Case "get-appxpackage"
                Dim seen As New HashSet(Of String)
                For Each fields In Packages(lines, InstalledScopes())
                    If seen.Add(fields(2)) Then result.Add(New PSObject("Name", fields(1), "PackageFullName", fields(2)))
                Next
            Case "get-appxprovisionedpackage"
                RequireOnline()
                For Each fields In Packages(lines, {"Provisioned"})
                    result.Add(New PSObject("DisplayName", fields(1), "PackageName", fields(2)))
                Next
            Case "remove-appxpackage"
                Remove(lines, storePath, InstalledScopes())
            Case "remove-appxprovisionedpackage"
                RequireOnline()
                Remove(lines, storePath, {"Provisioned"})
            Case Else
                Throw New InvalidOperationException("The term '" & Command & "' is not recognized as the name of a cmdlet.")
        End Select
        Return result
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
    End Sub

    ''' <summary>
    ''' Installed packages are the current user's, or with -AllUsers every account's.
    ''' </summary>
    Private Function InstalledScopes() As String()
        If Parameters.ContainsKey("AllUsers") Then Return {"User", "OtherUser"}
        Return {"User"}
    End Function

    Private Sub RequireOnline()
        If Not Parameters.ContainsKey("Online") Then Throw New ArgumentException(Command & " needs -Online or -Path.")
    End Sub

    Private Shared Function Packages(lines As List(Of String), scopes As String()) As IEnumerable(Of String())
        Return lines.Where(Function(line) Not line.StartsWith("#") And line.Trim() <> "") _
                    .Select(Function(line) line.Split(ControlChars.Tab)) _
                    .Where(Function(fields) scopes.Contains(fields(0)))
    End Function

    ''' <summary>
    ''' Removes every line of the package given by -Package in the scopes, and writes the store
    ''' back. When there is no such package or it is NonRemovable, nothing is written and the
    ''' failure is a non-terminating error.
    ''' </summary>
    Private Sub Remove(lines As List(Of String), storePath As String, scopes As String())
        Dim package As String = Parameters("Package")
        Dim matches As List(Of String()) = Packages(lines, scopes).Where(Function(fields) fields(2) = package).ToList()
        If matches.Count = 0 Or matches.Any(Function(fields) fields.Length > 3 AndAlso fields(3) = "NonRemovable") Then
            _HadErrors = True
            Return
        End If
        lines.RemoveAll(Function(line) matches.Any(Function(fields) line = String.Join(ControlChars.Tab, fields)))
        IO.File.WriteAllLines(storePath, lines)
    End Sub
End Class
