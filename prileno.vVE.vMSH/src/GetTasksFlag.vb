''' <summary>
''' How many of the last tasks GetTasks lists: the number the task list passes in SearchOptions.Flags.
''' </summary>
Public Enum GetTasksFlag
    ShowLastEntries20 = SearchOptions.Number_20
    ShowLastEntries50 = SearchOptions.Number_50
    ShowLastEntries200 = SearchOptions.Number_200
End Enum
