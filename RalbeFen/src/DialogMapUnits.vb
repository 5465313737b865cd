Option Compare Text
Imports System.IO
Imports System.Xml.Serialization
''' <summary>
''' Keeps the unit labels in UList and the list box in step, and rewrites MapUnitLabels.xml after
''' each add or remove.
''' </summary>
Public Class DialogMapUnits

    Dim UList As List(Of String)
    Private Sub frmMapUnit_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim pName As String
        pName = mSettingsFolder + "Settings\MapUnitLabels.xml"
        ' Construct an instance of the XmlSerializer with the type of object that is being deserialized.
        Dim mySerializer As XMLSerializer = New XMLSerializer(GetType(System.Collections.Generic.List(Of String)))
        Dim UnitFileInfo As FileInfo = New FileInfo(pName)
        ' A saved file replaces the designer's default labels; without one, the defaults seed
        ' UList and nothing is written until the first save.
        If UnitFileInfo.Exists = True Then 'If a file exits load it then we will add to it
            ' To read the file, create a FileStream.
            Using myFileStream As FileStream = New FileStream(pName, FileMode.Open)
                ' Call the Deserialize method and cast to the object type.
                UList = CType(mySerializer.Deserialize(myFileStream), List(Of String))
                Me.ListBox1.Items.Clear()
                For Each Item In UList
                    Me.ListBox1.Items.Add(Item)
                Next
            End Using
        Else 'add this to a blank list
            UList = New List(Of String)
            For Each Item In ListBox1.Items
                UList.Add(Item)
            Next
        End If
    End Sub
   
   
    Private Sub btnWriteFile_Click(sender As Object, e As EventArgs) Handles btnWriteFile.Click

        ' UList is rebuilt from the list box so the saved file matches what is shown.
        UList = New List(Of String)
        For Each Item In ListBox1.Items
            UList.Add(Item)
        Next
        ' An empty box adds nothing, but the file is still rewritten.
        If TextBox1.Text <> "" Then
            UList.Add(TextBox1.Text)
            ListBox1.Items.Add(TextBox1.Text)
        End If
        TextBox1.Text = ""
        Dim settingsFilename As String = CommonFunctions.mSettingsFolder + "\Settings\MapUnitLabels.xml"
        Dim mySerializer As XMLSerializer = New XMLSerializer(GetType(System.Collections.Generic.List(Of String)))
        ' To write to a file, create a StreamWriter object.
        Dim myWriter As StreamWriter = New StreamWriter(settingsFilename)
        mySerializer.Serialize(myWriter, UList)
        myWriter.Close()
    End Sub
    Public Sub SaveAndClose()
        UList = New List(Of String)
        ' Pending text goes into the box first so the loop below saves it once.
        If TextBox1.Text <> "" Then
            ListBox1.Items.Add(TextBox1.Text)
        End If
        For Each Item In ListBox1.Items
            UList.Add(Item)
        Next
        Dim settingsFilename As String = mSettingsFolder + "Settings\MapUnitLabels.xml"
        Dim mySerializer As XMLSerializer = New XMLSerializer(GetType(System.Collections.Generic.List(Of String)))
        ' To write to a file, create a StreamWriter object.
        Dim myWriter As StreamWriter = New StreamWriter(settingsFilename)
        mySerializer.Serialize(myWriter, UList)
        myWriter.Close()

    End Sub
    Private Sub btnRemoveItems_Click(sender As Object, e As EventArgs) Handles btnRemoveItems.Click

        'first let us remove the selected items from the list
        Dim SelItems As ListBox.SelectedObjectCollection = Me.ListBox1.SelectedItems
        ' List.Remove drops only the first match for each selected item; the box is then rebuilt
        ' from UList rather than edited while SelectedItems is being enumerated.
        For Each SelectedObject As Object In SelItems
            UList.Remove(SelectedObject.ToString)
        Next
        Me.ListBox1.Items.Clear()

        For Each Item As String In UList
            ListBox1.Items.Add(Item)
        Next

        Dim settingsFilename As String = mSettingsFolder + "Settings\MapUnitLabels.xml"

        Dim mySerializer As XMLSerializer = New XMLSerializer(GetType(System.Collections.Generic.List(Of String)))
        ' To write to a file, create a StreamWriter object.
        Dim myWriter As StreamWriter = New StreamWriter(settingsFilename)
        mySerializer.Serialize(myWriter, UList)
        myWriter.Close()

    End Sub
End Class
