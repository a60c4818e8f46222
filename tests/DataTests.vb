Imports System.IO
Imports Mono.Data.Sqlite

Public Class DataTests

    ''' <summary>
    ''' A new SQLite file with people(id, name, age): Ann 30 and Bob 40.
    ''' </summary>
    Friend Shared Function NewDatabase() As String
        Dim file As String = Path.Combine(Path.GetTempPath(), "vb6lib_" & Guid.NewGuid().ToString("N") & ".db")
        Using conn As New SqliteConnection("Data Source=" & file)
            conn.Open()
            Using cmd As New SqliteCommand("CREATE TABLE people (id INTEGER PRIMARY KEY, name TEXT, age INTEGER)", conn)
                cmd.ExecuteNonQuery()
            End Using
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

    <Fact>
    Public Sub AdoDataControlBindsTextBoxesAndWritesEditsBack()
        Dim file As String = NewDatabase()
        Using frm As VB6Form = NewForm()
            Dim adodc As New VB6Adodc()
            Dim txtName As New VB6TextBox() With {.DataField = "name"}
            Dim txtAge As New VB6TextBox() With {.DataField = "age"}
            frm.Controls.AddRange(New Control() {adodc, txtName, txtAge})
            adodc.ConnectionString = "Provider=SQLite;Data Source=" & file
            adodc.RecordSource = "SELECT * FROM people ORDER BY id"
            txtName.DataSource = adodc
            txtAge.DataSource = adodc
            adodc.Refresh()
            Assert.Equal("Ann", txtName.Text)
            Assert.Equal("30", txtAge.Text)

            adodc.Recordset.MoveNext()
            Assert.Equal("Bob", txtName.Text)
            txtName.Text = "Bobby"
            adodc.Recordset.MovePrevious()
            Assert.Equal("Ann", txtName.Text)
            Assert.Equal("Bobby", Query(file, "SELECT name FROM people WHERE id = 2"))

            adodc.EOFAction = MSAdodcLib.EOFActionEnum.adDoAddNew
            adodc.Recordset.MoveLast()
            Dim btnNext As Button = CType(adodc.Controls("btnMoveNext"), Button)
            btnNext.PerformClick()
            Assert.Equal(VBADODBEditAdd, CInt(adodc.Recordset.EditMode))
            txtName.Text = "Cy"
            txtAge.Text = "22"
            adodc.Recordset.MoveFirst()
            Assert.Equal(3L, Query(file, "SELECT COUNT(*) FROM people"))
            Assert.Equal(22L, Query(file, "SELECT age FROM people WHERE name = 'Cy'"))
        End Using
    End Sub

    Private Const VBADODBEditAdd As Integer = 2

    Private Shared Sub Click(ByVal dataControl As Control, ByVal buttonName As String)
        CType(dataControl.Controls(buttonName), Button).PerformClick()
    End Sub

    <Fact>
    Public Sub DaoDataControlMovesAndSavesEdits()
        Dim file As String = NewDatabase()
        Using frm As VB6Form = NewForm()
            Dim data As New VB6Data()
            Dim txtName As New VB6TextBox() With {.DataField = "name"}
            frm.Controls.AddRange(New Control() {data, txtName})
            data.DatabaseName = file
            data.RecordSource = "SELECT * FROM people ORDER BY id"
            txtName.DataSource = data
            data.Refresh()
            Assert.Equal("Ann", txtName.Text)
            txtName.Text = "Annie"
            Click(data, "btnMoveNext")
            Assert.Equal("Bob", txtName.Text)
            Assert.Equal("Annie", Query(file, "SELECT name FROM people WHERE id = 1"))
            Click(data, "btnMoveNext")
            Assert.Equal("Bob", txtName.Text)
        End Using
    End Sub

    <Fact>
    Public Sub RemoteDataControlMovesAndSavesEdits()
        Dim file As String = NewDatabase()
        Using frm As VB6Form = NewForm()
            Dim rdc As New VB6RemoteData()
            Dim txtAge As New VB6TextBox() With {.DataField = "age"}
            frm.Controls.AddRange(New Control() {rdc, txtAge})
            rdc.Connect = "Data Source=" & file
            rdc.SQL = "SELECT * FROM people ORDER BY id"
            rdc.LockType = MSRDC.LockTypeConstants.rdConcurRowVer
            txtAge.DataSource = rdc
            rdc.Refresh()
            Assert.Equal("30", txtAge.Text)
            Click(rdc, "btnMoveLast")
            Assert.Equal("40", txtAge.Text)
            txtAge.Text = "41"
            Click(rdc, "btnMoveFirst")
            Assert.Equal("30", txtAge.Text)
            Assert.Equal(41L, Query(file, "SELECT age FROM people WHERE id = 2"))
        End Using
    End Sub

End Class
