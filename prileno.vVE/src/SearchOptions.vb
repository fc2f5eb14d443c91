''' <summary>
''' Defines the search options to be used
''' </summary>
Public Enum SearchOptions As Byte
  Unknown = 0
  'View Type | Show a VE Task, Event or Alarm list
  View_Tasks = 1
  View_Events = 2
  View_Alarms = 3
  'Source and Entities
  Entities_All = 10
  Entities_OnlyObject = 11
  'Numbers
  Number_20 = 20
  ''' <summary>
  ''' Values are ordinals, not counts: Number_50 is 21, so take the count from the name.
  ''' </summary>
  Number_50 = 21
  Number_200 = 22
  'Time Range
  TR_LastHour = 30
  TR_Last3Hours = 31
  TR_Last12Hours = 32
  TR_Last24Hours = 33
  TR_LastWeek = 34
  TR_Last4Weeks = 35
  'Filter (needed for ECM Search)
  TimeRangeStart = 200
  TimeRangeEnd = 201
  ViewType = 202
  Entities = 203
  Numbers = 204
  ItemIdentifier = 205
  ItemType = 206
  NumberInfinity = 23

  'other spellings of the same options
  NotDefined = Unknown
  Tasks = View_Tasks
  Events = View_Events
  Alarms = View_Alarms
  [True] = Entities_All
  [False] = Entities_OnlyObject
  Number20 = Number_20
  Number50 = Number_50
  Number200 = Number_200
  DateStart = TimeRangeStart
  ShowAfterDate = TimeRangeStart
  DateEnd = TimeRangeEnd
  Drilldown = Entities
  Number = Numbers
  Flags = Numbers
  Identifier = ItemIdentifier
  TaskEntityId = ItemIdentifier
  Type = ItemType
End Enum
