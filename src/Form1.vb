''' <summary>
''' Reads launch parameters from config.cfg beside the executable and writes them into the
''' additionalStartupParameters element of DayZ Commander's settings.xml under local application
''' data. On load, an empty self-closing element is filled silently and the program exits. Any other
''' case shows the form, where the user can append the current value to a desktop text file or
''' overwrite it. Both write paths first loop on a message box until no DayZCommander process is
''' running.
''' </summary>
Public Class Form1
    ''' <summary>
    ''' Default value only; Form1_Load replaces it with the whole text of config.cfg before it is
    ''' used.
    ''' </summary>
    Public param As String = "-mod=@"
    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Me.Hide()
        Me.ShowInTaskbar = False
        param = My.Computer.FileSystem.ReadAllText(Application.StartupPath & "\config.cfg") 'Read out Parameters from config
        Dim content As String = My.Computer.FileSystem.ReadAllText(System.Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\DayZCommander\settings.xml")

        ' InStr is 1-based and returns 0 when absent, so the form appears unless the self-closing
        ' empty element exists.
        If InStr(content, "<_additionalStartupParameters/>") = 0 Then
            Me.Show()
        Else
            Dim run As Boolean = True
            ' Each OK on the message box re-checks the process list; the loop ends only once no
            ' DayZCommander process is found.
            While run = True
                If Process.GetProcessesByName("DayZCommander").Length = 0 Then
                    run = False
                Else

                    MsgBox("During the install please close your DayZ Commander!")

                End If
            End While
            ' Replace substitutes every occurrence of the self-closing tag.
            content = content.Replace("<_additionalStartupParameters/>", "<_additionalStartupParameters>" & param & "</_additionalStartupParameters>")
            My.Computer.FileSystem.WriteAllText(System.Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\DayZCommander\settings.xml", content, False)
            End
        End If

    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click

        Dim run As Boolean = True
        While run = True
            If Process.GetProcessesByName("DayZCommander").Length = 0 Then
                run = False
            Else

                MsgBox("During the install please close your DayZ Commander!")

            End If
        End While
        Dim start As Integer
        Dim last As Integer
        Dim content As String = My.Computer.FileSystem.ReadAllText(System.Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\DayZCommander\settings.xml")
        start = InStr(content, "<_additionalStartupParameters>")
        ' 31 is the closing tag's length. Example: opening tag at 1-based 10 and closing tag at 40
        ' give last 71, so Substring(9, 61) spans both tags and the text between.
        last = InStr(content, "</_additionalStartupParameters>") + _
        Len("</_additionalStartupParameters>")
        ' Only the opening tag is checked here.
        If start = 0 Then
            MsgBox("No Launchparameter found in the DayZ Commander settings!")
            Exit Sub
        End If

        content = content.Replace(content.Substring(start - 1, last - start), "<_additionalStartupParameters>" & param & "</_additionalStartupParameters>")
        My.Computer.FileSystem.WriteAllText(System.Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\DayZCommander\settings.xml", content, False)
        End
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        End

    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        Dim content As String
        content = My.Computer.FileSystem.ReadAllText(System.Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\DayZCommander\settings.xml")
        Dim start As Integer
        ' 30 is the opening tag's length, so start points just past it. Example: tag at 1 and
        ' closing tag at 45 give Substring(30, 14), the inner text only.
        start = InStr(content, "<_additionalStartupParameters>") + _
        Len("<_additionalStartupParameters>")
        Dim last As Integer
        last = InStr(content, "</_additionalStartupParameters>")
        If last = 0 Then
            MsgBox("No Launchparameter found in the DayZ Commander settings!")
            Exit Sub
        End If
        ' Append is True, so each save adds a new line instead of replacing the file.
        My.Computer.FileSystem.WriteAllText(System.Environment.GetFolderPath(Environment.SpecialFolder.Desktop) & "\DayZCommanderSave.txt", content.Substring(start - 1, last - start) & vbNewLine, True)
        MsgBox("Now safed you can now Override it")

    End Sub


End Class
