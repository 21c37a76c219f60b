Imports System.IO

Public Class Form1

    Private filename As String
    Dim path_root As String = System.IO.Path.GetDirectoryName(Application.ExecutablePath)

    Private Sub webIntAd_DocumentCompleted(sender As Object, e As System.EventArgs) Handles webIntAd.DocumentCompleted
        If webIntAd.DocumentTitle = "about:Blank" Then
            'If internet ad page cannot open
            StartSetup()
        ElseIf webIntAd.DocumentTitle = "Skip this ad" Then
            'If internet ad page contains Skip Ad button
            Activate()
            ' Waits about two seconds in one-second sleeps.
            Dim waitTime As DateTime = DateTime.Now.AddSeconds(2)
            While (waitTime > DateTime.Now)
                Application.DoEvents()
                System.Threading.Thread.Sleep(1000)
            End While

        ElseIf (String.IsNullOrWhiteSpace(webIntAd.DocumentTitle) = False) Then
            'If internet ad page does not contain Skip Ad button
            labelNoAds.Visible = True
        End If
    End Sub

    Private Sub StartSetup()
        'Start Setup
        Try
            Me.Hide()
            Dim p As New Process
            p.StartInfo.FileName = path_root + filename
            p.Start()
            p.WaitForExit()
        Catch ex As Exception
            MessageBox.Show(ex.Message, String.Empty, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        ' Runs whether or not the installer started or threw, so the ad form never returns after
        ' StartSetup and the exit code is always 1.
        Environment.Exit(1)
    End Sub


    Private Sub Form1_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        ' Attempt to open text file with config properties

        Try
            ' The trailing backslash is needed by both the config path and the installer path.
            If path_root.EndsWith("\") = False Then
                path_root = path_root + "\"
            End If

            ' A missing config file throws here, the catch shows the message, and the browser
            ' stays on about:Blank. A repeated key takes the value of its last line.
            For Each line As String In File.ReadAllLines(path_root & "skipadconfig.ini")
                ' Load properties based on the following structure: text1=property1
                '
                ' Current available properties:
                ' url      = Internet url showing ad
                ' file     = File to execute after ad skipped

                If line.StartsWith("url=", StringComparison.Ordinal) Then
                    webIntAd.Navigate(line.Substring(4))
                ElseIf line.StartsWith("file=", StringComparison.Ordinal) Then
                    ' Relative to the program folder, since StartSetup prefixes path_root.
                    filename = line.Substring(5)
                End If
            Next

        Catch ex As Exception
            MessageBox.Show(ex.Message, String.Empty, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub Form_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        ' Closes the form and terminates the application
        Application.Exit()
    End Sub

    Private Sub labelNoAds_Click(sender As Object, e As EventArgs) Handles labelNoAds.Click
        'Start setup if the "click here to skip it" label is clicked
        StartSetup()
    End Sub
End Class
