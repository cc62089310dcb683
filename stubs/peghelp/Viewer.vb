' Stand-in for peghelp.exe, the Pocket PC's help viewer: opens the help file its argument names
' ("file:name.htm#anchor"; a relative name is taken from the program's folder) and shows the
' text of the anchor's section, or says that the file or the anchor is missing.
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Windows.Forms

Module Viewer

    Public Sub Main(ByVal args() As String)
        Dim target As String = String.Join(" ", args).Trim(""""c)
        If target.StartsWith("file:") Then target = target.Substring(5)
        Dim anchor As String = ""
        If target.Contains("#") Then
            anchor = target.Substring(target.IndexOf("#") + 1)
            target = target.Substring(0, target.IndexOf("#"))
        End If
        target = target.Replace("\", "/")
        If Not Path.IsPathRooted(target) Then target = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, target)

        Dim text As String
        If Not File.Exists(target) Then
            text = "The help file " & target & " is missing."
        Else
            ' A section runs from the element carrying the anchor's id to the next element with an id.
            Dim m As Match = Regex.Match(File.ReadAllText(target), "<[^>]*\bid=""" & Regex.Escape(anchor) & """[^>]*>(.*?)(?=<[^>]*\bid=""|</body>)", RegexOptions.Singleline)
            If m.Success Then
                text = Regex.Replace(Regex.Replace(m.Groups(1).Value, "</(h\d|p)>", vbCrLf & vbCrLf), "<[^>]+>", "").Trim()
            Else
                text = "The help file has no section " & anchor & "."
            End If
        End If

        Dim form As New Form
        form.Text = "PocketRx Help"
        Dim box As New TextBox
        box.Multiline = True
        box.ReadOnly = True
        box.ScrollBars = ScrollBars.Vertical
        box.Dock = DockStyle.Fill
        box.Text = text
        form.Controls.Add(box)
        Application.Run(form)
    End Sub

End Module
