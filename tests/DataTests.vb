Imports System.IO
Imports Mono.Data.Sqlite

''' <summary>
''' Each test builds its own SQLite file, binds VB6 data controls or objects to it, and checks both
''' the shown values and what reached the file.
''' </summary>
Public Class DataTests

    ''' <summary>
    ''' A new SQLite file with people(id, name, age): Ann 30 and Bob 40.
    ''' </summary>
    Friend Shared Function NewDatabase() As String
        ' A GUID-based name keeps each test's database apart. SQLite creates the file when the
        ' connection opens.
        Dim file As String = Path.Combine(Path.GetTempPath(), "vb6lib_" & Guid.NewGuid().ToString("N") & ".db")
        Using conn As New SqliteConnection("Data Source=" & file)
            conn.Open()
            Using cmd As New SqliteCommand("CREATE TABLE people (id INTEGER PRIMARY KEY, name TEXT, age INTEGER)", conn)
                cmd.ExecuteNonQuery()
            End Using
            ' Each array is an (id, name, age) row, bound as parameters rather than placed in the
            ' SQL text.
            For Each row In {New Object() {1, "Ann", 30}, New Object() {2, "Bob", 40}}
                Using cmd As New SqliteCommand("INSERT INTO people (id, name, age) VALUES (@id, @name, @age)", conn)
                    cmd.Parameters.AddWithValue("@id", row(0))
                    cmd.Parameters.AddWithValue("@name", row(1))
                    cmd.Parameters.AddWithValue("@age", row(2))
                    cmd.ExecuteNonQuery()
                End Using
            Next
        End Using
        Return file
    End Function

    ''' <summary>
    ''' Opens a new connection per call. ExecuteScalar returns the first column of the first row, so
    ''' SQLite integers arrive as Long (hence 3L and 22L in the asserts). DDL and updates go through
    ''' here too.
    ''' </summary>
    Friend Shared Function Query(ByVal file As String, ByVal sql As String) As Object
        Using conn As New SqliteConnection("Data Source=" & file)
            conn.Open()
            Using cmd As New SqliteCommand(sql, conn)
                Return cmd.ExecuteScalar()
            End Using
        End Using
    End Function

    Private Shared Function NewForm() As VB6Form
        Dim frm As New VB6Form()
        CType(frm, Form).Show()
        Return frm
    End Function

    ''' <summary>
    ''' An ADO data control on the form, over the database file and the record source.
    ''' </summary>
    Private Shared Function AddAdodc(ByVal frm As VB6Form, ByVal file As String, ByVal recordSource As String) As VB6Adodc
        Dim adodc As New VB6Adodc()
        ' The control is placed on the form before it is configured. Nothing is opened here;
        ' callers bind controls first and then call Refresh.
        frm.Controls.Add(adodc)
        adodc.ConnectionString = "Data Source=" & file
        adodc.RecordSource = recordSource
        Return adodc
    End Function

    ''' <summary>
    ''' A text box on the form, bound to a field of a data control.
    ''' </summary>
    Private Shared Function AddBoundTextBox(ByVal frm As VB6Form, ByVal dataSource As Object, ByVal field As String) As VB6TextBox
        Dim txt As New VB6TextBox() With {.DataField = field}
        frm.Controls.Add(txt)
        ' DataField is set first, and DataSource only after the box is on the form.
        txt.DataSource = dataSource
        Return txt
    End Function

    <Fact>
    Public Sub AdoDataControlBindsTextBoxesAndWritesEditsBack()
        Dim file As String = NewDatabase()
        Using frm As VB6Form = NewForm()
            Dim adodc As VB6Adodc = AddAdodc(frm, file, "SELECT * FROM people ORDER BY id")
            ' Replaces AddAdodc's connection string with one that also names a provider, before
            ' Refresh opens it.
            adodc.ConnectionString = "Provider=SQLite;Data Source=" & file
            Dim txtName As VB6TextBox = AddBoundTextBox(frm, adodc, "name")
            Dim txtAge As VB6TextBox = AddBoundTextBox(frm, adodc, "age")
            adodc.Refresh()
            Assert.Equal("Ann", txtName.Text)
            Assert.Equal("30", txtAge.Text)

            adodc.Recordset.MoveNext()
            Assert.Equal("Bob", txtName.Text)
            ' The edit to the current row, id 2, must reach the file when the recordset moves
            ' away, while the box then shows Ann.
            txtName.Text = "Bobby"
            adodc.Recordset.MovePrevious()
            Assert.Equal("Ann", txtName.Text)
            Assert.Equal("Bobby", Query(file, "SELECT name FROM people WHERE id = 2"))

            adodc.EOFAction = MSAdodcLib.EOFActionEnum.adDoAddNew
            adodc.Recordset.MoveLast()
            Dim btnNext As Button = CType(adodc.Controls("btnMoveNext"), Button)
            ' With adDoAddNew, pressing next on the last row starts a new record instead of
            ' stopping.
            btnNext.PerformClick()
            Assert.Equal(VBADODBEditAdd, CInt(adodc.Recordset.EditMode))
            txtName.Text = "Cy"
            txtAge.Text = "22"
            adodc.Recordset.MoveFirst()
            ' Moving away saves the new row: two original rows plus Cy gives 3.
            Assert.Equal(3L, Query(file, "SELECT COUNT(*) FROM people"))
            Assert.Equal(22L, Query(file, "SELECT age FROM people WHERE name = 'Cy'"))
            ' After the database refuses an edit, the next one is still written.
            Query(file, "CREATE TRIGGER young BEFORE UPDATE ON people WHEN NEW.age > 150 BEGIN SELECT RAISE(ABORT, 'too old'); END")
            txtAge.Text = "200"
            ' 200 is over 150, so writing it during the move throws.
            Assert.ThrowsAny(Of Exception)(Sub() adodc.Recordset.MoveNext())
            txtAge.Text = "31"
            adodc.Recordset.MoveNext()
            ' The move that threw left Ann as the current row, and the following edit to 31 is
            ' saved there.
            Assert.Equal(31L, Query(file, "SELECT age FROM people WHERE name = 'Ann'"))
        End Using
    End Sub

    ''' <summary>
    ''' The EditMode value the test expects while a record is being added.
    ''' </summary>
    Private Const VBADODBEditAdd As Integer = 2

    ''' <summary>
    ''' Presses one of the data control's own navigation buttons, found by its name.
    ''' </summary>
    Private Shared Sub Click(ByVal dataControl As Control, ByVal buttonName As String)
        CType(dataControl.Controls(buttonName), Button).PerformClick()
    End Sub

    <Fact>
    Public Sub DaoDataControlMovesAndSavesEdits()
        Dim file As String = NewDatabase()
        Using frm As VB6Form = NewForm()
            Dim data As New VB6Data()
            frm.Controls.Add(data)
            ' The DAO control takes the file path itself, not a connection string.
            data.DatabaseName = file
            data.RecordSource = "SELECT * FROM people ORDER BY id"
            Dim txtName As VB6TextBox = AddBoundTextBox(frm, data, "name")
            data.Refresh()
            Assert.Equal("Ann", txtName.Text)
            txtName.Text = "Annie"
            Click(data, "btnMoveNext")
            Assert.Equal("Bob", txtName.Text)
            ' Moving on saved the edit to id 1.
            Assert.Equal("Annie", Query(file, "SELECT name FROM people WHERE id = 1"))
            data.Recordset.Edit()
            Assert.Equal(CInt(DAO.EditModeEnum.dbEditInProgress), data.EditMode)
            Click(data, "btnMoveNext")
            ' Bob is the last row, so after the second press the box still reads Bob.
            Assert.Equal("Bob", txtName.Text)
            ' A source changed twice before it opens opens once, with the last one.
            Dim errors As Integer = 0
            AddHandler data.Error, Sub(ByRef dataErr As Short, ByRef response As Short)
                                       errors += 1
                                       ' Answering continue keeps a raised error from being shown.
                                       ' The count lets the test prove none occurred.
                                       response = VBRUN.DataErrorConstants.vbDataErrContinue
                                   End Sub
            data.RecordSource = "SELECT * FROM nothing_here"
            data.RecordSource = "SELECT * FROM people WHERE id = 1"
            data.Refresh()
            Assert.Equal(0, errors)
            ' Only the id = 1 source opened, and it shows the Annie saved earlier.
            Assert.Equal("Annie", txtName.Text)
        End Using
    End Sub

    <Fact>
    Public Sub RemoteDataControlMovesAndSavesEdits()
        Dim file As String = NewDatabase()
        Using frm As VB6Form = NewForm()
            Dim rdc As New VB6RemoteData()
            frm.Controls.Add(rdc)
            ' BatchSize is set before connecting and must still read 20 after Refresh.
            rdc.BatchSize = 20
            rdc.Connect = "Data Source=" & file
            rdc.SQL = "SELECT * FROM people ORDER BY id"
            rdc.LockType = MSRDC.LockTypeConstants.rdConcurRowVer
            Dim txtAge As VB6TextBox = AddBoundTextBox(frm, rdc, "age")
            rdc.Refresh()
            Assert.Equal("30", txtAge.Text)
            Assert.Equal(20, rdc.BatchSize)
            Click(rdc, "btnMoveLast")
            Assert.Equal("40", txtAge.Text)
            rdc.Resultset.Edit()
            ' After Edit, EditMode reads 1.
            Assert.Equal(1, rdc.EditMode)
            txtAge.Text = "41"
            Click(rdc, "btnMoveFirst")
            Assert.Equal("30", txtAge.Text)
            ' Moving first writes 41 into Bob's row, id 2.
            Assert.Equal(41L, Query(file, "SELECT age FROM people WHERE id = 2"))
        End Using
    End Sub

    <Fact>
    Public Sub DataComboFillsFromRowSourceAndGivesBoundText()
        Dim file As String = NewDatabase()
        Using frm As VB6Form = NewForm()
            ' Ordering by name gives Ann at index 0 and Bob at index 1.
            Dim adodc As VB6Adodc = AddAdodc(frm, file, "SELECT id, name FROM people ORDER BY name")
            Dim combo As New VB6DataCombo()
            frm.Controls.Add(combo)
            combo.ListField = "name"
            ' ListField supplies the shown text and BoundColumn supplies BoundText. The Refresh
            ' after these settings fills the list.
            combo.BoundColumn = "id"
            combo.RowSource = adodc
            adodc.Refresh()
            Assert.Equal(2, combo.Items.Count)
            combo.SelectedIndex = 1
            Assert.Equal("Bob", combo.Text)
            ' Bob's id is 2, shown as text.
            Assert.Equal("2", combo.BoundText)
            combo.Text = "Nobody"
            ' Text that matches no item leaves BoundText empty.
            Assert.Equal("", combo.BoundText)
            ' Fields named after the row source take effect at once.
            Dim combo2 As New VB6DataCombo()
            frm.Controls.Add(combo2)
            combo2.RowSource = adodc
            combo2.ListField = "name"
            ' adodc is already open, so setting ListField after RowSource fills the list without
            ' another Refresh.
            Assert.Equal(2, combo2.Items.Count)
        End Using
    End Sub

    Public Class Person
        Public Property Name As String
    End Class

    <Fact>
    Public Sub BindingCollectionBindsAnObjectToARecordset()
        Dim file As String = NewDatabase()
        Dim rs As New ADODB.Recordset()
        rs.Open("SELECT * FROM people ORDER BY id", "Data Source=" & file, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockOptimistic)
        Dim person As New Person()
        Dim bindings As New VB6BindingCollection()
        bindings.DataSource = rs
        ' Binds person.Name to the "name" field. UpdateControls pushes the current row, Ann, into
        ' it.
        bindings.Add(person, "Name", "name")
        bindings.UpdateControls()
        Assert.Equal("Ann", person.Name)
        rs.MoveNext()
        Assert.Equal("Bob", person.Name)
        person.Name = "Robert"
        rs.MoveFirst()
        Assert.Equal("Ann", person.Name)
        ' Changing the bound property and then moving writes it to id 2.
        Assert.Equal("Robert", Query(file, "SELECT name FROM people WHERE id = 2"))
        ' Assigning to an unknown field raises 3265.
        Assert.Equal(3265, LanguageTests.ErrorNumber(Sub() rs.Fields("nope").Value = 1))
    End Sub

    <Fact>
    Public Sub DataFormatTurnsTheFieldIntoTheShownText()
        Dim file As String = NewDatabase()
        Using frm As VB6Form = NewForm()
            ' The record source here is a bare table name, not a query.
            Dim adodc As VB6Adodc = AddAdodc(frm, file, "people")
            Dim txtAge As VB6TextBox = AddBoundTextBox(frm, adodc, "age")
            txtAge.DataFormat.Type = VB6StdDataFormat.FormatType.fmtCustom
            txtAge.DataFormat.Format = "0.00"
            adodc.Refresh()
            ' The expected text comes from Format itself, so the check holds in any culture.
            Assert.Equal(Format(30, "0.00"), txtAge.Text)
        End Using
    End Sub

    <Fact>
    Public Sub DataFormatsSpeakVB6AndBadTextRaisesTheErrorEvent()
        Dim file As String = NewDatabase()
        Query(file, "ALTER TABLE people ADD COLUMN born DATETIME")
        ' Every row gets the same date, so the first row shows it.
        Query(file, "UPDATE people SET born = '2020-01-15 00:00:00'")
        Using frm As VB6Form = NewForm()
            Dim adodc As VB6Adodc = AddAdodc(frm, file, "SELECT * FROM people ORDER BY id")
            Dim txtBorn As VB6TextBox = AddBoundTextBox(frm, adodc, "born")
            txtBorn.DataFormat.Type = VB6StdDataFormat.FormatType.fmtCustom
            txtBorn.DataFormat.Format = "dd mmm yyyy"
            Dim txtAge As VB6TextBox = AddBoundTextBox(frm, adodc, "age")
            txtAge.DataFormat.Type = VB6StdDataFormat.FormatType.fmtCustom
            txtAge.DataFormat.Format = "Currency"
            Dim errors As New List(Of Integer)
            ' Records each error number and sets cancelDisplay so nothing is shown.
            AddHandler adodc.Error, Sub(number As Integer, ByRef description As String, scode As Integer, source As String, helpFile As String, helpContext As Integer, ByRef cancelDisplay As Boolean)
                                        errors.Add(number)
                                        cancelDisplay = True
                                    End Sub
            Dim culture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
            ' en-US fixes the month name and currency symbol that the asserts spell out. Finally
            ' restores the saved culture.
            Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("en-US")
            Try
                adodc.Refresh()
                Assert.Equal("15 Jan 2020", txtBorn.Text)
                Assert.Equal("$30.00", txtAge.Text)
                txtAge.Text = "$2,600.00"
                adodc.Recordset.MoveNext()
                ' The currency text "$2,600.00" is parsed back to 2600 and saved when the move
                ' leaves Ann's row.
                Assert.Equal(2600L, Query(file, "SELECT age FROM people WHERE id = 1"))
                txtAge.Text = "abc"
                adodc.Recordset.MovePrevious()
                ' "abc" cannot be read as the number the field holds, so moving raises Error
                ' exactly once, with 13.
                Assert.Equal({13}, errors)
            Finally
                Threading.Thread.CurrentThread.CurrentCulture = culture
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' A data environment that holds one named connection, one parameterised command and one
    ''' recordset.
    ''' </summary>
    Public Class PeopleEnvironment
        Inherits VB6DataEnvironment

        Public Sub New(ByVal file As String)
            CreateConnection("Conn1", "Data Source=" & file)
            ' The single ? placeholder is filled by the one parameter created next.
            Dim cmd As ADODB.Command = CreateCommand("OlderThan", "SELECT name FROM people WHERE age > ? ORDER BY age", ADODB.CommandTypeEnum.adCmdText)
            CreateParameter(cmd, "minAge")
            CreateRecordset("rsOlderThan", cmd)
        End Sub

        Public Sub OlderThan(ByVal minAge As Integer)
            Commands("OlderThan").Parameters("minAge").Value = minAge
            ' Sets the parameter and then runs the command into the named recordset, which is
            ' reused on each call.
            ExecuteCommand(Commands("OlderThan"), Connections("Conn1"), Recordsets("rsOlderThan"))
        End Sub
    End Class

    <Fact>
    Public Sub DataEnvironmentRunsACommandWithAParameter()
        Dim env As New PeopleEnvironment(NewDatabase())
        env.OlderThan(35)
        Dim rs As ADODB.Recordset = env.Recordsets("rsOlderThan")
        Assert.Equal("Bob", rs.Fields("name").Value)
        env.OlderThan(20)
        ' Age over 35 leaves only Bob. Over 20 gives both rows.
        Assert.Equal(2, rs.RecordCount)
        ' A text box binds to the command's recordset by the command's name.
        Using frm As VB6Form = NewForm()
            ' DataMember names the command, and the bound recordset is the one last run with 20
            ' and ordered by age, so Ann (30) is first.
            Dim txt As New VB6TextBox() With {.DataField = "name", .DataMember = "OlderThan"}
            frm.Controls.Add(txt)
            txt.DataSource = env
            Assert.Equal("Ann", txt.Text)
        End Using
    End Sub

End Class
