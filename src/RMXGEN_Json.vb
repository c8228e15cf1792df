Imports System.IO
Imports System.IO.Compression
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.StartPanel
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Module RMXGEN_Json
    ''' <summary>
    ''' Loads a JSON file from a specified path, deserializes it 
    ''' to an object graph, and returns an instance of T.
    ''' </summary>
    ''' <param name="filePath">The path to the JSON file to be loaded.</param>
    ''' <returns>The deserialized object graph.</returns>
    Public Function LoadJSONFile(Of T)(filePath As String) As T
        Logger.DebugStart($"RMXGEN_Json.LoadJSONFile(filePath={filePath})")
        ' The path is checked first so a missing file fails with this fixed message. The message
        ' does not include the path, which appears only in the debug log line above.
        If Not File.Exists(filePath) Then
            Throw New FileNotFoundException("Data file not found.")
        End If
        Dim jsonData As String = File.ReadAllText(filePath)
        ' JObject.Parse throws unless the root of the text is a JSON object. A file holding a
        ' top-level array or a bare value fails here even when T could accept it.
        Dim jsonObject As JObject = JObject.Parse(jsonData)
        ' If an exception is thrown between DebugStart and this line, Logger.logDepth stays one
        ' level higher for every later log entry.
        Logger.DebugEnd($"RMXGEN_Json.LoadJSONFile(filePath={filePath})")
        Return JsonConvert.DeserializeObject(Of T)(jsonData)
    End Function

    ''' <summary>
    ''' Loads a JSON file from a ZipArchiveEntry, deserializes it 
    ''' to an object graph, and returns an instance of T.
    ''' </summary>
    ''' <param name="entry">The ZipArchive entry.</param>
    ''' <returns>The deserialized object graph.</returns>
    Public Function LoadJSONFileFromZip(Of T)(entry As ZipArchiveEntry) As T
        Logger.DebugStart($"RMXGEN_Json.LoadJSONFileFromZip(entry={entry.Name})")
        Dim data As String = ""
        ' Open the entry and read the JSON data
        Using stream As Stream = entry.Open()
            Using reader As New StreamReader(stream)
                data = reader.ReadToEnd()
            End Using
        End Using
        ' This is the same root-object check as in the path overload, so zip entries follow the
        ' same rule.
        Dim jsonObject As JObject = JObject.Parse(data)
        Logger.DebugEnd($"RMXGEN_Json.LoadJSONFileFromZip(entry={entry.Name})")
        Return JsonConvert.DeserializeObject(Of T)(data)
    End Function

    ''' <summary>
    ''' Loads a JSON file from a specified folder and file name, 
    ''' deserializes it to an object graph, and returns an instance of T.
    ''' </summary>
    ''' <param name="folderPath">The path to the folder holding the file.</param>
    ''' <param name="fileName">The JSON file name to load.</param>
    ''' <returns>The deserialized object graph.</returns>
    Public Function LoadJSONFile(Of T)(folderPath As String, fileName As String) As T
        Logger.DebugStart($"RMXGEN_Json.LoadJSONFile(folderPath={folderPath},fileName={fileName})")
        ' Combine the folder path and file name to get the complete file path
        Dim filePath As String = Path.Combine(folderPath, fileName)

        ' Check if the file exists
        If Not File.Exists(filePath) Then
            Throw New FileNotFoundException("Data file not found.")
        End If

        ' Read the JSON file and parse it
        Dim jsonData As String = File.ReadAllText(filePath)
        Dim jsonObject As JObject = JObject.Parse(jsonData)
        Logger.DebugEnd($"RMXGEN_Json.LoadJSONFile(folderPath={folderPath},fileName={fileName})")
        Return JsonConvert.DeserializeObject(Of T)(jsonData)
    End Function

    ''' <summary>
    ''' Loads an integer file from a ZipArchiveEntry, parses 
    ''' it to an integer, and returns the integer value.
    ''' </summary>
    ''' <param name="entry">The ZipArchive entry.</param>
    ''' <returns>The parsed integer value.</returns>
    Public Function LoadIntegerFileFromZip(entry As ZipArchiveEntry) As Integer
        Logger.DebugStart($"RMXGEN_Json.LoadIntegerFileFromZip(entry={entry.Name})")
        Dim data As String = ""
        ' Open the entry and read the integer value
        Using stream As Stream = entry.Open()
            Using reader As New StreamReader(stream)
                data = reader.ReadToEnd()
            End Using
        End Using
        Logger.DebugEnd($"RMXGEN_Json.LoadIntegerFileFromZip(entry={entry.Name})")
        ' Val takes the leading number and skips spaces, so "42" plus a newline gives 42 and
        ' "12abc" gives 12. Empty or non-numeric text gives 0 with no error. CInt rounds halves to
        ' even, so 2.5 gives 2, and it throws OverflowException outside the Int32 range.
        Return CInt(Val(data))
    End Function

    ''' <summary>
    ''' Loads an integer file from a specified folder and file name, parses 
    ''' it to an integer, and returns the integer value.
    ''' </summary>
    ''' <param name="folderPath">The path to the folder holding the file.</param>
    ''' <param name="fileName">The integer file name to load.</param>
    ''' <returns>The parsed integer value.</returns>
    Public Function LoadIntegerFile(folderPath As String, fileName As String) As Integer
        Logger.DebugStart($"RMXGEN_Json.LoadIntegerFile(folderPath={folderPath},fileName={fileName})")
        ' Combine the folder path and file name to get the complete file path
        Dim filePath As String = Path.Combine(folderPath, fileName)

        ' Check if the file exists
        If Not File.Exists(filePath) Then
            Throw New FileNotFoundException("Data file not found.")
        End If

        ' Read the file and parse it
        Dim data As String = File.ReadAllText(filePath)
        Logger.DebugEnd($"RMXGEN_Json.LoadIntegerFile(folderPath={folderPath},fileName={fileName})")
        ' This parses the same way as LoadIntegerFileFromZip, so a file holding no number returns
        ' 0.
        Return CInt(Val(data))
    End Function

    ''' <summary>
    ''' Any existing file is overwritten. The folder must already exist, or File.WriteAllText throws
    ''' DirectoryNotFoundException.
    ''' </summary>
    Public Sub SaveJSONFile(filePath As String, obj As Object)
        Logger.DebugStart($"RMXGEN_Json.SaveJSONFile(filePath={filePath})")
        Dim json As String = JsonConvert.SerializeObject(obj, Formatting.Indented)
        File.WriteAllText(filePath, json)
        Logger.DebugEnd($"RMXGEN_Json.SaveJSONFile(filePath={filePath})")
    End Sub
    Public Sub SaveJSONFile(folderPath As String, fileName As String, obj As Object)
        Logger.DebugStart($"RMXGEN_Json.SaveJSONFile(folderPath={folderPath},fileName={fileName})")
        ' Path.Combine, as in the load overloads.
        Dim filePath = Path.Combine(folderPath, fileName)
        Dim json As String = JsonConvert.SerializeObject(obj, Formatting.Indented)
        File.WriteAllText(filePath, json)
        Logger.DebugEnd($"RMXGEN_Json.SaveJSONFile(folderPath={folderPath},fileName={fileName})")
    End Sub
    Public Sub SaveIntegerFile(folderPath As String, fileName As String, int As Integer)
        Logger.DebugStart($"RMXGEN_Json.SaveIntegerFile(folderPath={folderPath},fileName={fileName})")
        Dim filePath = Path.Combine(folderPath, fileName)
        ' The value is written as digits only, with no trailing newline, so LoadIntegerFile reads
        ' the same number back.
        File.WriteAllText(filePath, int.ToString)
        Logger.DebugEnd($"RMXGEN_Json.SaveIntegerFile(folderPath={folderPath},fileName={fileName})")
    End Sub

End Module
