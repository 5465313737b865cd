''' <summary>
''' The Int16 code that starts every record of an application log (.GKT_LOG) file. The record
''' classes of AppLogFile write these as their _ObjectID (AppInfoRecordWrite writes 1000 itself;
''' 1002 is the product item inside an app-info record, not a record of its own).
''' </summary>
Public Enum ALF_RecordTypeEnum As Short
    AppInfoVers1 = 1000
    AppRecordVers1 = 1001
    VehicleObjectVersion1 = 1003
    WeatherRecordObject = 1004
End Enum
