Imports System.Reflection
Imports Microsoft.VisualBasic.ApplicationServices
Imports Mono.Data.Sqlite

''' <summary>Each test makes its own server folder of SQLite databases and drives the real form.</summary>
Public Class DatadoctorTests
    Implements IDisposable

    ''' <summary>
    ''' Three bank rows with codes 54, 21 and 999, and a bookingtransaction table that starts
    ''' without country_id, so the scripts have a column to add.
    ''' </summary>
    Private Const BankSql As String = "CREATE TABLE crbank_tran (mybankid INT, Scth_bank_id INT, country_id INT); " &
        "INSERT INTO crbank_tran VALUES (1, 1, 54), (2, 2, 21), (3, 7, 999); CREATE TABLE bookingtransaction (bookingid INT);"
    ''' <summary>
    ''' The two messages a good Execute shows, in this order; Assert.Equal compares them item by
    ''' item with the list Dialogs returns.
    ''' </summary>
    Private Shared ReadOnly Success As String() = {"Hotel Script executed successfully", "Extra ForignX Script executed successfully"}

    Private ReadOnly mServer As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
    Private ReadOnly mForm As New Global.Datadoctor.Datadoctor()

    Public Sub New()
        ' The form comes from a field initializer, which runs before this line, so only settings
        ' read after construction see this folder.
        Environment.SetEnvironmentVariable("DATADOCTOR_SERVERNAME", mServer)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        mForm.Dispose()
        ' The folder may not exist, because the unknown-server test never calls MakeServer.
        If Directory.Exists(mServer) Then Directory.Delete(mServer, True)
    End Sub

    ''' <summary>Makes the server with the setting's database and, unless told not to, its warehouse.</summary>
    Private Sub MakeServer(sql As String, Optional warehouse As Boolean = True)
        Directory.CreateDirectory(mServer)
        ' The database is named after the application, and change_database later derives the
        ' warehouse name from it by adding "_WH".
        Run("datadoctor", sql)
        If warehouse Then Run("datadoctor_WH", "CREATE TABLE bookingtransaction (bookingid INT);")
    End Sub

    ''' <summary>Runs SQL in a database of the server; returns its rows as "a|b;c|d".</summary>
    Private Function Run(database As String, sql As String) As String
        ' Opening a file that does not exist creates it, which is how MakeServer builds databases.
        Using conn As New SqliteConnection("Data Source=" & Path.Combine(mServer, database & ".db"))
            conn.Open()
            Using reader = New SqliteCommand(sql, conn).ExecuteReader()
                Dim rows As New List(Of String)
                While reader.Read()
                    ' A NULL cell becomes "" here, so a row (1, 5, NULL) reads as "1|5|".
                    rows.Add(String.Join("|", Enumerable.Range(0, reader.FieldCount).Select(Function(i) reader(i).ToString())))
                End While
                Return String.Join(";", rows)
            End Using
        End Using
    End Function

    ''' <summary>Does the action and returns the text of each message box it showed, closing each.</summary>
    Private Shared Function Dialogs(action As Action) As List(Of String)
        Dim shown As New List(Of String)
        ' Ticks run while a modal box pumps messages inside action, and closing each box lets
        ' action continue to its next step.
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick,
            Sub()
                ' The list is copied before any box closes, so closing does not change the
                ' collection being looped over.
                For Each box As Form In Application.OpenForms.Cast(Of Form).Where(Function(f) f.GetType().Name = "MessageBoxForm").ToList()
                    shown.Add(CStr(box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box)))
                    box.Close()
                Next
            End Sub
        timer.Start()
        action()
        timer.Stop()
        Return shown
    End Function

    Private Function Execute() As List(Of String)
        ' PerformClick runs the button's handler on this thread, so every dialog has been shown
        ' and closed when this returns.
        Return Dialogs(Sub() CType(mForm.Controls("btnExecute"), Button).PerformClick())
    End Function

    <Fact>
    Public Sub StartShowsTheDatadoctorWindowWithExecute()
        MakeServer(BankSql)
        ' Creates the program's own application object through a non-public constructor, so
        ' app.Run goes through its real startup.
        Dim app = CType(Activator.CreateInstance(GetType(Global.Datadoctor.Datadoctor).Assembly.GetType("Datadoctor.My.MyApplication"), True), WindowsFormsApplicationBase)
        Dim seen As String = Nothing
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick,
            Sub()
                ' Run returns only when the main form closes, so the timer closes it once it is
                ' visible.
                Dim main As Form = app.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.Visible)
                If main IsNot Nothing Then
                    seen = main.GetType().Name & ": " & main.Text & ", " & main.Controls("btnExecute").Text
                    timer.Stop()
                    main.Close()
                End If
            End Sub
        timer.Start()
        app.Run(New String() {})
        Assert.Equal("Datadoctor: Datadoctor, Execute", seen)
    End Sub

    <Fact>
    Public Sub ConnectsToTheSettingsDatabaseOnThisMachinesServer()
        MakeServer(BankSql)
        Dim connected As Boolean
        Assert.Empty(Dialogs(Sub() connected = mForm.connection()))
        Assert.True(connected)
        ' change_database sets the warehouse name from the selected database.
        Assert.Equal("datadoctor_WH", eZeeNextGen.Core.db_name_WH)
    End Sub

    <Fact>
    Public Sub UnknownServerShowsItsMessageOnceAndTheWindowStillOpens()
        ' No server folder was made, so connecting fails, but the form must still show.
        Dim shown = Dialogs(Sub() mForm.Show())
        Assert.Equal(1, shown.Count)
        Assert.Contains(mServer, shown(0))
        Assert.True(mForm.Visible)
    End Sub

    <Fact>
    Public Sub LoadKeepsTheFirstPairOfARepeatedOldCode()
        MakeServer(BankSql)
        Assert.Empty(Dialogs(Sub() mForm.Show()))
        ' Reads a private field; 226 entries, and key "0021" must map to "0180".
        Dim map = CType(mForm.GetType().GetField("dicSCTH_Nationality", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(mForm), Dictionary(Of String, String))
        Assert.Equal(226, map.Count)
        Assert.Equal("0180", map("0021"))
    End Sub

    <Fact>
    Public Sub ExecuteRewritesCodesRunsBothScriptsAndResetsOwnBanks()
        ' Adds a fourth row with Scth_bank_id 0 and code 277.
        MakeServer(BankSql & " INSERT INTO crbank_tran VALUES (4, 0, 277);")
        mForm.Show()
        Assert.Equal(Success, Execute())
        ' Expected: rows 1 and 2 get new codes and Scth_bank_id 0, row 3 with 999 stays as it was,
        ' and 277 becomes 137.
        Assert.Equal("1|0|213;2|0|180;3|7|999;4|0|137", Run("datadoctor", "SELECT mybankid, Scth_bank_id, country_id FROM crbank_tran ORDER BY mybankid"))
        For Each database In {"datadoctor", "datadoctor_WH"}
            Assert.Equal("1", Run(database, "SELECT COUNT(*) FROM pragma_table_info('bookingtransaction') WHERE name = 'country_id'"))
        Next
    End Sub

    <Fact>
    Public Sub AddsCountryIdWhereMissingAndASecondRunSkipsIt()
        ' With no country_id column, the second run checks that the column guard skips adding it
        ' again.
        MakeServer("CREATE TABLE crbank_tran (mybankid INT, Scth_bank_id INT); INSERT INTO crbank_tran VALUES (1, 5); CREATE TABLE bookingtransaction (bookingid INT);")
        mForm.Show()
        Assert.Equal(Success, Execute())
        Assert.Equal(Success, Execute())
        ' The added column is a nullable INT, and the old row keeps Scth_bank_id 5.
        Assert.Equal("country_id|INT|0", Run("datadoctor", "SELECT name, type, [notnull] FROM pragma_table_info('crbank_tran') WHERE name = 'country_id'"))
        Assert.Equal("1|5|", Run("datadoctor", "SELECT * FROM crbank_tran"))
    End Sub

    <Fact>
    Public Sub MissingWarehouseShowsOneErrorAndSkipsTheRest()
        ' The warehouse file is missing, so opening it throws.
        MakeServer(BankSql, warehouse:=False)
        mForm.Show()
        Dim shown = Execute()
        Assert.Equal(1, shown.Count)
        Assert.Contains("datadoctor_WH", shown(0))
        ' Codes are rewritten but Scth_bank_id is not reset, so only the steps before the
        ' warehouse error ran.
        Assert.Equal("1|1|213;2|2|180;3|7|999", Run("datadoctor", "SELECT mybankid, Scth_bank_id, country_id FROM crbank_tran ORDER BY mybankid"))
    End Sub

    <Fact>
    Public Sub WithoutScthBankIdTheBanksAreLeftUnchanged()
        ' Without a Scth_bank_id column, the row keeps its values and both scripts still report
        ' success.
        MakeServer("CREATE TABLE crbank_tran (mybankid INT, country_id INT); INSERT INTO crbank_tran VALUES (5, 999); CREATE TABLE bookingtransaction (bookingid INT);")
        mForm.Show()
        Assert.Equal(Success, Execute())
        Assert.Equal("5|999", Run("datadoctor", "SELECT * FROM crbank_tran"))
    End Sub

End Class
