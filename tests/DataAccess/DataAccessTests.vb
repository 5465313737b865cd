Imports System.Data.OleDb
Imports System.IO
Imports Xunit

''' <summary>
''' The yield monitor's database LorleVel.mdb through the OleDb and ADOX stand-ins (SQLite behind the Jet connection
''' string): made, filled and read the way BrabeRix's frmMain does it, and listed through RalbeFen's MDBUtils.
''' </summary>
Public Class DataAccessTests
    Implements IDisposable

    ''' <summary>
    ''' Each test gets its own folder, named with a new GUID in "N" form (32 hex digits, no
    ''' hyphens). xUnit makes a new instance of the class for every test, so no two tests share a
    ''' database file.
    ''' </summary>
    Private ReadOnly TempFolder As String = Path.Combine(Path.GetTempPath(), "DataAccessTests_" & Guid.NewGuid().ToString("N"))
    ' As frmMain.LoadSettings builds them: the folder ends in a backslash.
    Private ReadOnly YDataDIR As String = TempFolder & "\"
    ''' <summary>
    ''' This is the same file that CNString names. YDataDIR already ends in a backslash, so YDataDIR
    ''' &amp; "LorleVel.mdb" and Path.Combine(TempFolder, "LorleVel.mdb") give one path. File.Exists
    ''' checks and the MDBUtils calls use this form.
    ''' </summary>
    Private ReadOnly MDBName As String = Path.Combine(TempFolder, "LorleVel.mdb")
    ''' <summary>
    ''' Every helper here opens its own connection from this string. Execute, FillTable and the
    ''' insert test all reach the database only through it, so all of them see the file that
    ''' CreateDataBase made.
    ''' </summary>
    Private ReadOnly CNString As String = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & YDataDIR & "LorleVel.mdb; Jet OLEDB:Engine Type=5"

    ''' <summary>
    ''' This runs before each test. It creates the folder that Cat.Create writes into. The folder
    ''' holds no database until a test calls CreateDataBase, and
    ''' MissingDatabaseFileIsNotCreatedByOpening relies on that.
    ''' </summary>
    Public Sub New()
        Directory.CreateDirectory(TempFolder)
    End Sub

    ''' <summary>
    ''' The recursive delete removes the database and anything else a test left in the folder once
    ''' that test's instance is disposed.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(TempFolder, True)
    End Sub

    ''' <summary>
    ''' Opens a fresh connection, runs one statement with no result set, and closes it. Nothing
    ''' catches an error, so a failing statement reaches the caller as it is raised, which
    ''' BadStatementRaisesOleDbExceptionWithItsErrors depends on.
    ''' </summary>
    Private Sub Execute(ByVal SQLQ As String)
        Dim oCon As New OleDb.OleDbConnection
        oCon.ConnectionString = CNString
        oCon.Open()
        Dim OleCmd As New OleDb.OleDbCommand(SQLQ, oCon)
        OleCmd.CommandText = SQLQ
        OleCmd.CommandType = CommandType.Text
        OleCmd.ExecuteNonQuery()
        oCon.Close()
    End Sub

    ''' <summary>
    ''' Reads a whole table through a data adapter, with the name in brackets so names with spaces
    ''' work. Fill names the DataTable after the table, and that table is returned. It stays usable
    ''' after the connection closes, and its column types come from the provider, which the tests
    ''' assert (Single for SugarPerc and LbsUnitDiv).
    ''' </summary>
    Private Function FillTable(ByVal TableName As String) As DataTable
        Dim SWCon As New OleDb.OleDbConnection(CNString)
        SWCon.Open()
        Dim SWCmd As New OleDb.OleDbCommand("SELECT * FROM [" & TableName & "]", SWCon)
        SWCmd.CommandTimeout = 30
        Dim SWDataAdapter As New OleDb.OleDbDataAdapter
        Dim SWDataSet As New DataSet
        SWDataAdapter.SelectCommand = SWCmd
        SWDataAdapter.Fill(SWDataSet, TableName)
        SWCon.Close()
        Return SWDataSet.Tables(TableName)
    End Function

    ' frmMain.CreateDataBase and InsertCrops: the catalog late-bound, then the tables and the crops.
    Private Sub CreateDataBase()
        ' The catalog is late-bound through CreateObject, so Cat.Create is resolved at run time.
        ' It must make the file before the first Execute, because every connection opens this Data
        ' Source.
        Dim Cat As Object = CreateObject("ADOX.catalog")
        Cat.Create("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & YDataDIR & "LorleVel.mdb; Jet OLEDB:Engine Type=5")
        ' Each table's IDENTITY (1,1) key numbers rows from 1, so the three crops inserted below
        ' get IDs 1, 2 and 3 in the order they were inserted.
        Execute("Create Table Crop(ID int IDENTITY (1,1) PRIMARY KEY,CropName nchar(20),HarvUnit nchar(20),LbsUnitDiv Single, TarePercen Single)")
        Execute("Create Table Fields(ID int IDENTITY (1,1) PRIMARY KEY,FieldID nchar(25))")
        Execute("Create Table Varieties(ID int IDENTITY (1,1) PRIMARY KEY,VarietyID nchar(25))")
        Execute("Create Table Trucks(ID int IDENTITY (1,1) PRIMARY KEY,TruckID nchar(25),  Net_Weight int)")
        Execute("Create Table Loads(ID int IDENTITY (1,1) PRIMARY KEY, FieldID nchar(25),HarvesterID nchar(5),LoadID int,TruckID nchar(25), Weight Single, Area Single, DateLoaded Date, GrossWeight int, LoadAverageYld Single,SugarPerc Single)")
        Execute("Create Table FieldStats(ID int IDENTITY (1,1) PRIMARY KEY,FieldID nchar(25),LoadCount int,TotalWeight Single,TotalArea single,PassCount int)")
        ' The crops go in as Beets, Potatoes, Edible Beans. The first test asserts that order and
        ' the IDs that follow from it.
        Execute("INSERT INTO `Crop` (`CropName`,`HarvUnit`, `LbsUnitDiv`, `TarePercen`) VALUES ('Beets', 'Ton', 2000, 3)")
        Execute("INSERT INTO `Crop` (`CropName`,`HarvUnit`, `LbsUnitDiv`, `TarePercen`) VALUES ('Potatoes', 'cwt', 2000, 3)")
        Execute("INSERT INTO `Crop` (`CropName`, `HarvUnit`, `LbsUnitDiv`, `TarePercen`) VALUES ('Edible Beans', 'cwt', 2000, 3)")
    End Sub

    <Fact>
    Public Sub CreatedDatabaseGivesBackItsCropsThroughADataAdapter()
        CreateDataBase()

        Assert.True(File.Exists(MDBName))
        Dim Crops As DataTable = FillTable("Crop")
        Assert.Equal(3, Crops.Rows.Count)
        Assert.Equal({"Beets", "Potatoes", "Edible Beans"}, Crops.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("CropName"))).ToArray())
        Assert.Equal({"Ton", "cwt", "cwt"}, Crops.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("HarvUnit"))).ToArray())
        Assert.Equal(1, CInt(Crops.Rows(0)("ID")))
        Assert.Equal(3, CInt(Crops.Rows(2)("ID")))
        ' Assert.Equal compares boxed values here. A boxed 2000.0F equals the cell only if the
        ' column really came back as Single, so this also checks the declared column type.
        Assert.Equal(2000.0F, Crops.Rows(1)("LbsUnitDiv"))
        Assert.Equal(3.0F, Crops.Rows(1)("TarePercen"))
    End Sub

    <Fact>
    Public Sub AlterTableAddColumnShowsInTheLoadsSchema()
        CreateDataBase()
        ' OldLoads is made without SugarPerc. The next assertion proves the column is absent, so
        ' the later checks show that ALTER TABLE added it.
        Execute("Create Table OldLoads(ID int IDENTITY (1,1) PRIMARY KEY, FieldID nchar(25), Weight Single)")
        Assert.False(FillTable("OldLoads").Columns.Contains("SugarPerc"))

        Execute("ALTER TABLE OldLoads ADD COLUMN SugarPerc Single")

        Dim Loads As DataTable = FillTable("OldLoads")
        Assert.True(Loads.Columns.Contains("SugarPerc"))
        Assert.Equal(GetType(Single), Loads.Columns("SugarPerc").DataType)
        ' MDBUtils is given only the file path. It opens the database by itself and must still see
        ' the column added through Execute's connection.
        Assert.True(New RalbeFen.MDBUtils().TableContainsColumn(MDBName, "OldLoads", "SugarPerc"))
    End Sub

    <Fact>
    Public Sub MDBUtilsListsTheTablesAndFindsTheYieldTable()
        CreateDataBase()
        Dim ctl As New RalbeFen.MDBUtils
        ' The name has a space, which is why CreateYieldTable's statement and FillTable put table
        ' names in brackets.
        Const YieldMapName As String = "North 40_Beets_H1_TCYM"
        Assert.False(ctl.ContainsTable(MDBName, YieldMapName))

        ' frmMain.CreateYieldTable
        Execute("Create Table [" & YieldMapName.Replace("]", "") & "] (ID int IDENTITY(1,1),Latitude Double, Longitude Double, Speed Single, Heading Single, Yield Single, HeaderStat Int, Altitude Single, HarvTime Date, HarvDate Date, HDOP Single, GPSStatus Int, ShaftRPM Int, RawWeight Int, CalWeight Int, CalFactor Single, Pass int, LoadID Int, HarvesterID nchar(5), LbsPerSecond Single, DistanceInches int, SwathInches int, TarePercent Single, Variety int) ")

        ' The list order is not assumed, so it is sorted ordinally before comparing. Ordinal order
        ' puts uppercase before lowercase, so "FieldStats" ('S' is 83) comes before "Fields" ('s'
        ' is 115), and "North 40_…" falls between "Loads" and "Trucks".
        Assert.Equal({"Crop", "FieldStats", "Fields", "Loads", YieldMapName, "Trucks", "Varieties"}, ctl.GetTableListFromAccess(MDBName).OrderBy(Function(n) n, StringComparer.Ordinal).ToArray())
        Assert.True(ctl.ContainsTable(MDBName, YieldMapName))
        ' ArrayList.Contains matches case-sensitively.
        Assert.False(ctl.ContainsTable(MDBName, YieldMapName.ToLower()))
        ' The three crops from CreateDataBase, counted through MDBUtils' own connection.
        Assert.Equal(3, ctl.GetRecordCount(MDBName, "Crop"))
    End Sub

    ''' <summary>
    ''' BrabeRix's own MDBUtils, as frmMain asks it whether a field's yield table is there yet: it reads the database
    ''' file it is given.
    ''' </summary>
    <Fact>
    Public Sub BrabeRixMDBUtilsReadsTheDatabaseItIsGiven()
        CreateDataBase()
        Execute("Create Table [North_Beets_A_TCYM] (ID int IDENTITY(1,1), Yield Single)")

        Dim ctl As New BrabeRix.MDBUtils
        ' The list comes back untyped, so Cast(Of String) is needed before Assert.Contains can
        ' match a string.
        Assert.Contains("North_Beets_A_TCYM", ctl.GetTableListFromAccess(MDBName).Cast(Of String))
        Assert.True(ctl.ContainsTable(MDBName, "North_Beets_A_TCYM"))
    End Sub

    <Fact>
    Public Sub YieldRecordWithDateLiteralsAndPositionalParameterReadsBack()
        CreateDataBase()
        Execute("Create Table [F1_Beets_H1_TCYM] (ID int IDENTITY(1,1),Latitude Double, Longitude Double, Yield Single, HarvTime Date, HarvDate Date, HarvesterID nchar(5), Pass int)")

        ' As YMProcs.WriteDBRecWithSQL builds it: times and dates as #…# literals, the harvester as the one ? parameter.
        Dim sqlconn As New OleDbConnection(CNString)
        sqlconn.Open()
        Dim sqlCommand As New OleDbCommand
        sqlCommand.Connection = sqlconn
        ' The values are written into the SQL as literals. #14:5# is a time with no date, and the
        ' harvester is left to the single ? placeholder. OleDb binds placeholders by position, so
        ' the parameter name given below is not used to match it.
        sqlCommand.CommandText = "INSERT INTO `F1_Beets_H1_TCYM` (`Latitude`, `Longitude`, `Yield`, `HarvTime`, `HarvDate`, `HarvesterID`, `Pass`) VALUES (45.5,-98.25,12.5,#14:5#,#2025-06-03#,?,2)"
        sqlCommand.Parameters.AddWithValue("HarvesterID", "H1")
        ' The return value is the number of rows affected: one inserted record.
        Assert.Equal(1, sqlCommand.ExecuteNonQuery())
        sqlconn.Close()

        Dim Row As DataRow = FillTable("F1_Beets_H1_TCYM").Rows(0)
        Assert.Equal(45.5, Row("Latitude"))
        Assert.Equal(12.5F, Row("Yield"))
        ' A time-only literal reads back as a DateTime on the OLE Automation zero date, with
        ' 14:05:00 as its time of day.
        Assert.Equal(New DateTime(1899, 12, 30, 14, 5, 0), Row("HarvTime"))
        Assert.Equal(New DateTime(2025, 6, 3), Row("HarvDate"))
        Assert.Equal("H1", Row("HarvesterID"))
    End Sub

    <Fact>
    Public Sub BadStatementRaisesOleDbExceptionWithItsErrors()
        CreateDataBase()

        ' frmMain.AddNewColumnsToLoadsTable on a Loads table that already has GrossWeight.
        Dim ex As Exception = Assert.ThrowsAny(Of Exception)(Sub() Execute("ALTER TABLE Loads ADD COLUMN GrossWeight int"))

        ' ThrowsAny accepts any exception, so this DirectCast is where the exact type is checked.
        ' Anything other than an OleDbException fails the test with an InvalidCastException.
        Dim OleEx As OleDbException = DirectCast(ex, OleDb.OleDbException)
        Assert.Equal(1, OleEx.Errors.Count)
        Assert.Contains("duplicate column name: GrossWeight", OleEx.Errors(0).Message)
        Assert.NotEqual(0, OleEx.Errors(0).NativeError)
        ' The error's Source is the provider name taken from the connection string.
        Assert.Equal("Microsoft.Jet.OLEDB.4.0", OleEx.Errors(0).Source)
    End Sub

    <Fact>
    Public Sub MissingDatabaseFileIsNotCreatedByOpening()
        ' RalbeFen raises its own copy of OleDbException; both copies are DbExceptions.
        Dim ex As Common.DbException = Assert.ThrowsAny(Of Common.DbException)(Sub() Call New RalbeFen.MDBUtils().GetTableListFromAccess(MDBName))

        ' Matching on the type's Name, not the type itself, lets either copy of OleDbException
        ' satisfy the test.
        Assert.Equal("OleDbException", ex.GetType().Name)
        Assert.Contains("Could not find file", ex.Message)
        ' The folder exists because the constructor made it, but the failed call must not leave a
        ' database file in it.
        Assert.False(File.Exists(MDBName))
    End Sub

End Class
