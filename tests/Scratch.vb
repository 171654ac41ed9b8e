' Test helpers: a scratch registry in the test's working directory, never the machine's own
' store, and a user's answer to the next message box.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Friend Module Scratch
    Friend Const StartKey As String = "Security\Shell\StartInfo\Start"

    ' Mono reads MONO_REGISTRY_PATH at the process's first registry call, which comes after this.
    Sub New()
        Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", IO.Path.Combine(Environment.CurrentDirectory, "registry"))
    End Sub

    ' Removes the start menu key, so that a test holds only the entries it writes.
    Friend Sub ClearStart()
        Registry.LocalMachine.DeleteSubKeyTree(StartKey, False)
    End Sub

    ' Writes an entry with its Rank; a favourite also gets Favorite 1 and its FavoriteOrder.
    Friend Sub AddEntry(name As String, rank As Integer, Optional favoriteOrder As Byte() = Nothing)
        Using key As RegistryKey = Registry.LocalMachine.CreateSubKey(StartKey & "\" & name)
            key.SetValue("Rank", rank, RegistryValueKind.DWord)
            If favoriteOrder IsNot Nothing Then
                key.SetValue("Favorite", 1, RegistryValueKind.DWord)
                key.SetValue("FavoriteOrder", favoriteOrder, RegistryValueKind.Binary)
            End If
        End Using
    End Sub

    Friend Function ValueOf(name As String, valueName As String) As Object
        Using key As RegistryKey = Registry.LocalMachine.OpenSubKey(StartKey & "\" & name)
            Return key.GetValue(valueName)
        End Using
    End Function

    Friend Function Names(form As Main) As String()
        Return form.ListBox1.Items.Cast(Of DataRowView)().Select(Function(row) CStr(row("Name"))).ToArray()
    End Function
End Module

' Clicks the button named Button on the next message box, as a user would, and keeps what it said.
Friend Class MessageBoxAnswer
    Friend Caption, Message As String
    Private ReadOnly Button As String
    Private WithEvents Ticker As New Timer With {.Interval = 100}

    Friend Sub New(button As String)
        Me.Button = button
        Ticker.Start()
    End Sub

    Private Sub Ticker_Tick(sender As Object, e As EventArgs) Handles Ticker.Tick
        For Each box As Form In Application.OpenForms
            If box.Modal Then
                Ticker.Stop()
                Caption = box.Text
                Message = box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(box)
                box.Controls.OfType(Of Button)().First(Function(b) b.Text = Button).PerformClick()
                Exit Sub
            End If
        Next
    End Sub
End Class
