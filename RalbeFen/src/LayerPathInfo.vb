''' <summary>
''' Splits the active layer path into client, grower and field folder names relative to the shared
''' base folder. GetInfo hands a file path to ParseGrowerFieldInfo, which reads
''' CommonFunctions.mBaseFolder and CommonFunctions.mActiveLayer, compares their directory arrays
''' and fills the public name and folder fields. The passed path is used only for LayerFolder,
''' FileName and Layer. The client, grower and field values always come from mActiveLayer. Parsing
''' also appends a trailing backslash to the shared mBaseFolder when it lacks one.
''' </summary>
Public Class LayerPathInfo
    Public BaseFolder As String
    Public Client As String
    Public Grower As String
    Public Field As String
    Public Layer As String
    Public FileName As String
    Public ClientFolder As String
    Public GrowerFolder As String
    Public FieldFolder As String
    Public LayerFolder As String
    Public Sub New()

    End Sub
    Public Sub GetInfo(ByVal Layer As String)
        ParseGrowerFieldInfo(Layer)
    End Sub
    Private Sub ParseGrowerFieldInfo(ByVal SelFile As String)
        Dim ArrayBaseFolder() As String
        Dim ArrayDataFolder() As String
        Dim I As Integer
        Dim Folder As String = ""

        ' When mBaseFolder is Nothing the method does nothing, so every field keeps its earlier
        ' value.
        If (CommonFunctions.mBaseFolder Is Nothing = False) Then
            ArrayBaseFolder = CommonFunctions.ParsePathNametoDirArray(CommonFunctions.mBaseFolder)
            ArrayDataFolder = CommonFunctions.ParsePathNametoDirArray(CommonFunctions.mActiveLayer)
            ' Both arrays are parsed before this append, so the append does not change
            ' ArrayBaseFolder. It only ensures that ClientFolder gets a separator after the base
            ' path.
            If CommonFunctions.mBaseFolder.EndsWith("\") = False Then
                CommonFunctions.mBaseFolder = CommonFunctions.mBaseFolder & "\"
            End If
            ' If ArrayBaseFolder has N entries, the data array's entries N, N+1 and N+2 become
            ' Client, Grower and Field. For example, N=2 with 6 data entries gives Client from
            ' entry 2, Grower from entry 3 and Field from entry 4.
            If Not ArrayDataFolder Is Nothing Then
                'Get the Client Name from the Array
                If ArrayDataFolder.GetUpperBound(0) >= ArrayBaseFolder.Length Then
                    Client = ArrayDataFolder(ArrayBaseFolder.Length)
                    ClientFolder = CommonFunctions.mBaseFolder & Client & "\"
                Else
                    ' Only the name is cleared here; ClientFolder keeps whatever value it had
                    ' before.
                    Client = ""
                End If
                'Get the GrowerName from the Array
                If ArrayDataFolder.GetUpperBound(0) >= ArrayBaseFolder.Length + 1 Then
                    Grower = ArrayDataFolder(ArrayBaseFolder.Length + 1)
                    GrowerFolder = ClientFolder & Grower & "\"
                Else
                    Grower = ""
                End If
                'Get the FieldName from the Array
                If ArrayDataFolder.GetUpperBound(0) >= ArrayBaseFolder.Length + 2 Then
                    Field = ArrayDataFolder(ArrayBaseFolder.Length + 2)
                    ' Built from the GrowerFolder found above.
                    FieldFolder = GrowerFolder & Field & "\"
                Else
                    Field = ""
                End If
                ' This loop runs only when there are path segments beyond the field entry (index
                ' N+3 onward). With fewer entries it is skipped.
                For I = ArrayBaseFolder.Length + 3 To ArrayDataFolder.Length - 1
                    Folder = Folder & "\" & ArrayDataFolder(I)
                Next
                ' These values come from SelFile, not from mActiveLayer, so the two paths can
                ' disagree.
                LayerFolder = System.IO.Path.GetDirectoryName(SelFile)
                FileName = System.IO.Path.GetFileName(SelFile)
                'use this below code for having current layer in datafolder
                Layer = System.IO.Path.GetFileName(FileName)

            End If
        End If
    End Sub
    ''' <summary>
    ''' Same steps as ParseGrowerFieldInfo, but FieldFolder is built from CommonFunctions.mGrowerFolder.
    ''' </summary>
    Private Sub ParseGrowerFieldInfoBackwards(ByVal SelFile As String)
        Dim ArrayBaseFolder() As String
        Dim ArrayDataFolder() As String
        Dim I As Integer
        Dim Folder As String = ""

        If (CommonFunctions.mBaseFolder Is Nothing = False) Then
            ArrayBaseFolder = CommonFunctions.ParsePathNametoDirArray(CommonFunctions.mBaseFolder)
            ArrayDataFolder = CommonFunctions.ParsePathNametoDirArray(CommonFunctions.mActiveLayer)
            If CommonFunctions.mBaseFolder.EndsWith("\") = False Then
                CommonFunctions.mBaseFolder = CommonFunctions.mBaseFolder & "\"
            End If
            If Not ArrayDataFolder Is Nothing Then
                'Get the Client Name from the Array
                If ArrayDataFolder.GetUpperBound(0) >= ArrayBaseFolder.Length Then
                    Client = ArrayDataFolder(ArrayBaseFolder.Length)
                    ClientFolder = CommonFunctions.mBaseFolder & Client & "\"
                Else
                    Client = ""
                End If
                'Get the GrowerName from the Array
                If ArrayDataFolder.GetUpperBound(0) >= ArrayBaseFolder.Length + 1 Then
                    Grower = ArrayDataFolder(ArrayBaseFolder.Length + 1)
                    GrowerFolder = ClientFolder & Grower & "\"
                Else
                    Grower = ""
                End If
                'Get the FieldName from the Array
                If ArrayDataFolder.GetUpperBound(0) >= ArrayBaseFolder.Length + 2 Then
                    Field = ArrayDataFolder(ArrayBaseFolder.Length + 2)
                    ' The result is a usable path only when mGrowerFolder already ends with a
                    ' backslash.
                    FieldFolder = CommonFunctions.mGrowerFolder & Field & "\"
                Else
                    Field = ""
                End If
                For I = ArrayBaseFolder.Length + 3 To ArrayDataFolder.Length - 1
                    Folder = Folder & "\" & ArrayDataFolder(I)
                Next
                LayerFolder = System.IO.Path.GetDirectoryName(SelFile)
                FileName = System.IO.Path.GetFileName(SelFile)
                'use this below code for having current layer in datafolder
                Layer = System.IO.Path.GetFileName(FileName)

            End If
        End If
    End Sub
End Class
