''' <summary>
''' Writes browser Bookmarks files where the checker looks for them, under a test's own data folder.
''' </summary>
Friend Module BookmarkFiles
    Public Const Edge As String = "Microsoft/Edge/User Data/Default/Bookmarks"
    Public Const Chrome As String = "Google/Chrome/User Data/Default/Bookmarks"

    ''' <summary>
    ''' A bookmark bar with a link and a folder holding two more, an "other" root with one link, and an
    ''' empty synced root; url lets a test point the links at its own server.
    ''' </summary>
    Public Function Sample(Optional baseUrl As String = "http://127.0.0.1:1") As String
        Return "{
 ""checksum"": ""0123456789abcdef"",
 ""roots"": {
  ""bookmark_bar"": {
   ""children"": [
    { ""date_added"": ""13350000000000000"", ""guid"": ""g-ok"", ""id"": ""5"", ""name"": ""Local OK"", ""type"": ""url"", ""url"": """ & baseUrl & "/ok"" },
    { ""children"": [
       { ""date_added"": ""13350000000000001"", ""guid"": ""g-missing"", ""id"": ""7"", ""name"": ""Missing page"", ""type"": ""url"", ""url"": """ & baseUrl & "/missing"" },
       { ""date_added"": ""13350000000000002"", ""guid"": ""g-settings"", ""id"": ""8"", ""name"": ""Settings page"", ""type"": ""url"", ""url"": ""chrome://settings"" }
      ],
      ""date_added"": ""13340000000000000"", ""date_modified"": ""13350000000000003"", ""guid"": ""g-folder"", ""id"": ""6"", ""name"": ""Folder A"", ""type"": ""folder"" }
   ],
   ""date_added"": ""13300000000000000"", ""date_modified"": ""13350000000000003"", ""guid"": ""g-bar"", ""id"": ""1"", ""name"": ""Bookmarks bar"", ""type"": ""folder""
  },
  ""other"": {
   ""children"": [
    { ""date_added"": ""13350000000000004"", ""guid"": ""g-closed"", ""id"": ""9"", ""name"": ""Closed port"", ""type"": ""url"", ""url"": ""http://127.0.0.1:1/closed"" }
   ],
   ""date_added"": ""13300000000000000"", ""date_modified"": ""0"", ""guid"": ""g-other"", ""id"": ""2"", ""name"": ""Other bookmarks"", ""type"": ""folder""
  },
  ""synced"": { ""children"": [], ""date_added"": ""13300000000000000"", ""date_modified"": ""0"", ""guid"": ""g-synced"", ""id"": ""3"", ""name"": ""Mobile bookmarks"", ""type"": ""folder"" }
 },
 ""version"": 1
}"
    End Function

    Public Function Write(dataFolder As String, browser As String, Optional json As String = Nothing) As String
        Dim file As String = Path.Combine(dataFolder, browser)
        Directory.CreateDirectory(Path.GetDirectoryName(file))
        IO.File.WriteAllText(file, If(json, Sample()))
        Return file
    End Function
End Module
