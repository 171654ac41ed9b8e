''' <summary>
''' Checks the up and down buttons, which are expected to reorder start menu entries by rewriting
''' their registry values and to keep the moved entry selected. Each test builds a fresh start menu,
''' picks an entry through Move and reads back Rank, Favorite and FavoriteOrder with ValueOf beside
''' the listed names.
''' </summary>
Public Class MoveTests
    ''' <summary>
    ''' Selection comes first because each button acts on the selected entry.
    ''' </summary>
    Private Shared Sub Move(form As Main, index As Integer, button As Button)
        form.ListBox1.SelectedIndex = index
        button.PerformClick()
    End Sub

    <Fact>
    Public Sub UpAndDownSwapRanksAndKeepTheMovedEntrySelected()
        ClearStart()
        AddEntry("calendar", 9)
        AddEntry("contacts", 7)
        AddEntry("settings", 5)
        AddEntry("tasks", 3)
        Using form As New Main
            form.Show()
            ' Settings (rank 5) moves above contacts (rank 7), so the two ranks swap: settings 7,
            ' contacts 5.
            Move(form, 2, form.btUp)
            Assert.Equal({7, 5}, {ValueOf("settings", "Rank"), ValueOf("contacts", "Rank")})
            Assert.Equal({"calendar", "settings", "contacts", "tasks"}, Names(form))
            Assert.Equal({"settings", "7"}, {form.Label1.Text, form.Label2.Text})

            ' No new selection: after the move settings sits at index 1 and stays selected, so
            ' Down moves it back.
            form.btDown.PerformClick()
            Assert.Equal({5, 7}, {ValueOf("settings", "Rank"), ValueOf("contacts", "Rank")})
            Assert.Equal({"calendar", "contacts", "settings", "tasks"}, Names(form))
            Assert.Equal(2, form.ListBox1.SelectedIndex)
        End Using
    End Sub

    <Fact>
    Public Sub EqualRanksLeaveTheMovedEntryOneHigherOrLower()
        For Each moveUp As Boolean In {True, False}
            ClearStart()
            AddEntry("settings", 5)
            AddEntry("tasks", 5)
            Using form As New Main
                form.Show()
                If moveUp Then
                    Move(form, 1, form.btUp)
                    ' With equal ranks a swap would change nothing, so the moved entry rises to 6
                    ' while settings keeps 5.
                    Assert.Equal({6, 5}, {ValueOf("tasks", "Rank"), ValueOf("settings", "Rank")})
                    Assert.Equal("tasks", form.Label1.Text)
                Else
                    Move(form, 0, form.btDown)
                    ' Moving down instead lowers settings to 4 and leaves tasks at 5, so both
                    ' passes end in the same order.
                    Assert.Equal({4, 5}, {ValueOf("settings", "Rank"), ValueOf("tasks", "Rank")})
                    Assert.Equal("settings", form.Label1.Text)
                End If
                Assert.Equal({"tasks", "settings"}, Names(form))
            End Using
        Next
    End Sub

    <Fact>
    Public Sub MovesAcrossTheFavouritesCarryFavoriteAndFavoriteOrder()
        ClearStart()
        AddEntry("phone", 1, {2, 0})
        AddEntry("messaging", 9, {1, 0})
        AddEntry("calendar", 8)
        Using form As New Main
            form.Show()
            ' Calendar crosses the last favourite, so it takes messaging's Favorite flag and its
            ' FavoriteOrder bytes, and messaging loses FavoriteOrder entirely.
            Move(form, 2, form.btUp)
            Assert.Equal({"phone", "calendar", "messaging"}, Names(form))
            Assert.Equal({1, 0}, {ValueOf("calendar", "Favorite"), ValueOf("messaging", "Favorite")})
            Assert.Equal(New Byte() {1, 0}, ValueOf("calendar", "FavoriteOrder"))
            Assert.Null(ValueOf("messaging", "FavoriteOrder"))
            Assert.Equal("calendar", form.Label1.Text)

            form.btDown.PerformClick()
            Assert.Equal({"phone", "messaging", "calendar"}, Names(form))
            Assert.Equal({0, 1}, {ValueOf("calendar", "Favorite"), ValueOf("messaging", "Favorite")})
            Assert.Equal(New Byte() {1, 0}, ValueOf("messaging", "FavoriteOrder"))
            Assert.Null(ValueOf("calendar", "FavoriteOrder"))
            Assert.Equal("calendar", form.Label1.Text)
        End Using
    End Sub

    <Fact>
    Public Sub TwoFavouritesSwapFavoriteOrder()
        ClearStart()
        AddEntry("phone", 1, {2, 0})
        AddEntry("messaging", 9, {1, 0})
        Using form As New Main
            form.Show()
            ' Between two favourites only FavoriteOrder is traded, {1,0} against {2,0}, which
            ' reverses their places.
            Move(form, 1, form.btUp)
            Assert.Equal({"messaging", "phone"}, Names(form))
            Assert.Equal(New Byte() {2, 0}, ValueOf("messaging", "FavoriteOrder"))
            Assert.Equal(New Byte() {1, 0}, ValueOf("phone", "FavoriteOrder"))
            Assert.Equal("messaging", form.Label1.Text)
        End Using
    End Sub

    <Fact>
    Public Sub UpOnTheFirstAndDownOnTheLastChangeNothing()
        ClearStart()
        AddEntry("calendar", 8)
        AddEntry("contacts", 7)
        Using form As New Main
            form.Show()
            ' Up on index 0 and Down on the last index are no-ops; the selection made by the
            ' second call is what remains.
            Move(form, 0, form.btUp)
            Move(form, 1, form.btDown)
            Assert.Equal({8, 7}, {ValueOf("calendar", "Rank"), ValueOf("contacts", "Rank")})
            Assert.Equal({"calendar", "contacts"}, Names(form))
            Assert.Equal(1, form.ListBox1.SelectedIndex)
        End Using
    End Sub
End Class
