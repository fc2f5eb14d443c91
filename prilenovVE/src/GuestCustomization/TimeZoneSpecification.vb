' Keeps a fixed, lazily built catalogue of time zones, each with a key name, a display label and
' an integer index, and answers lookups against it. Every public shared function first checks the
' shared list and calls InitializeClass while it is still Nothing. Whichever of them is called
' first therefore builds the catalogue, and later calls reuse it. GetTimeZones hands out the whole
' catalogue as an array, while the two GetTimeZone overloads scan it linearly by name or by index
' and return the first match. Instances cannot change after construction, since all three
' properties are read-only.
Imports System.Collections.Generic

Namespace GuestCustomization

    ''' <summary>
    ''' Each instance pairs a key name with a display label and an index. Instances made with the
    ''' public constructor outside InitializeClass are not added to the shared list, so the lookups
    ''' never return them.
    ''' </summary>
    Public Class TimeZoneSpecification
        Private m_Index As Integer
        Private m_Name As String
        Private m_DisplayName As String

        ''' <summary>
        ''' Shared catalogue, Nothing until the first public call. It is assigned only in
        ''' InitializeClass and keeps entries in the order they were added there, not sorted by
        ''' Index or Name.
        ''' </summary>
        Private Shared m_TimeZoneList As List(Of TimeZoneSpecification)

        ''' <summary>
        ''' Returns a new array built from the cached list in insertion order, so callers may sort
        ''' or filter the array without touching the cache. The elements are the shared instances,
        ''' which cannot be modified through their read-only properties.
        ''' </summary>
        Public Shared Function GetTimeZones() As TimeZoneSpecification()
            If m_TimeZoneList Is Nothing Then
                InitializeClass()
            End If
            Return m_TimeZoneList.ToArray()
        End Function

        ''' <summary>
        ''' Linear search by key name: the first entry whose Name equals the argument is returned,
        ''' and Nothing comes back when none matches, so callers must test the result. Only Name is
        ''' compared, so "Tokyo Standard Time" returns the entry with index 235 while the label
        ''' "(GMT+09:00) Seoul" matches nothing. Whether case matters follows the project's Option
        ''' Compare setting.
        ''' </summary>
        Public Shared Function GetTimeZone(ByVal name As String) As TimeZoneSpecification
            Dim ret As TimeZoneSpecification = Nothing

            ' Lazy build on first use; each public entry point repeats this guard so any of them
            ' can safely be the first call.
            If m_TimeZoneList Is Nothing Then
                InitializeClass()
            End If

            'Find the timezone with the name we're looking for.
            For Each tz As TimeZoneSpecification In m_TimeZoneList
                If tz.Name = name Then
                    ret = tz
                    Exit For
                End If
            Next
            Return ret
        End Function

        ''' <summary>
        ''' Same linear search keyed on Index. Index values are not list positions: GetTimeZone(0)
        ''' returns the last entry added (Dateline Standard Time), and GetTimeZone(90) returns the
        ''' first. The 75 entries carry distinct indexes, so an absent value such as 5 is the only
        ''' way to get Nothing back.
        ''' </summary>
        Public Shared Function GetTimeZone(ByVal tzIndex As Integer) As TimeZoneSpecification
            Dim ret As TimeZoneSpecification = Nothing

            If m_TimeZoneList Is Nothing Then
                InitializeClass()
            End If

            'Find the timezone with the index we're looking for.
            For Each tz As TimeZoneSpecification In m_TimeZoneList
                If tz.Index = tzIndex Then
                    ret = tz
                    Exit For
                End If
            Next
            Return ret
        End Function

        'List of timezones as directly extracted from the XSD file. This list is not supposed to be altered.
        'In order to manipulate this list, see the GetTimeZones function.
        Private Shared Sub InitializeClass()

            ' Entries are gathered in a local list and handed to the shared field only as the last
            ' step, so the Nothing check in the callers stays true until every entry is present.
            Dim list As New List(Of TimeZoneSpecification)

            ' Arguments are key name, display label, then index. Entries are added in label order
            ' from (GMT) through (GMT+13:00), then (GMT-01:00) down to (GMT-12:00). Index values
            ' do not follow that order; for example 110 is added before 95.
            list.Add(New TimeZoneSpecification("Greenwich Standard Time", "(GMT) Casablanca, Monrovia", 90))
            list.Add(New TimeZoneSpecification("GMT Standard Time", "(GMT) Greenwich Mean Time : Dublin, Edinburgh, Lisbon, London", 85))
            list.Add(New TimeZoneSpecification("W. Europe Standard Time", "(GMT+01:00) Amsterdam, Berlin, Bern, Rome, Stockholm, Vienna", 110))
            list.Add(New TimeZoneSpecification("Central Europe Standard Time", "(GMT+01:00) Belgrade, Bratislava, Budapest, Ljubljana, Prague", 95))
            list.Add(New TimeZoneSpecification("Romance Standard Time", "(GMT+01:00) Brussels, Copenhagen, Madrid, Paris", 105))
            list.Add(New TimeZoneSpecification("Central European Standard Time", "(GMT+01:00) Sarajevo, Skopje, Warsaw, Zagreb", 100))
            list.Add(New TimeZoneSpecification("W. Central Africa Standard Time", "(GMT+01:00) West Central Africa", 113))
            list.Add(New TimeZoneSpecification("GTB Standard Time", "(GMT+02:00) Athens, Istanbul, Minsk", 130))
            list.Add(New TimeZoneSpecification("E. Europe Standard Time", "(GMT+02:00) Bucharest", 115))
            list.Add(New TimeZoneSpecification("Egypt Standard Time", "(GMT+02:00) Cairo", 120))
            list.Add(New TimeZoneSpecification("South Africa Standard Time", "(GMT+02:00) Harare, Pretoria", 140))
            list.Add(New TimeZoneSpecification("FLE Standard Time", "(GMT+02:00) Helsinki, Kyiv, Riga, Sofia, Tallinn, Vilnius", 125))
            list.Add(New TimeZoneSpecification("Israel Standard Time", "(GMT+02:00) Jerusalem", 135))
            list.Add(New TimeZoneSpecification("Arabic Standard Time", "(GMT+03:00) Baghdad", 158))
            list.Add(New TimeZoneSpecification("Arab Standard Time", "(GMT+03:00) Kuwait, Riyadh", 150))
            list.Add(New TimeZoneSpecification("Russian Standard Time", "(GMT+03:00) Moscow, St. Petersburg, Volgograd", 145))
            list.Add(New TimeZoneSpecification("E. Africa Standard Time", "(GMT+03:00) Nairobi", 155))
            list.Add(New TimeZoneSpecification("Iran Standard Time", "(GMT+03:30) Tehran", 160))
            list.Add(New TimeZoneSpecification("Arabian Standard Time", "(GMT+04:00) Abu Dhabi, Muscat", 165))
            list.Add(New TimeZoneSpecification("Caucasus Standard Time", "(GMT+04:00) Baku, Tbilisi, Yerevan", 170))
            list.Add(New TimeZoneSpecification("Afghanistan Standard Time", "(GMT+04:30) Kabul", 175))
            list.Add(New TimeZoneSpecification("Ekaterinburg Standard Time", "(GMT+05:00) Ekaterinburg", 180))
            list.Add(New TimeZoneSpecification("West Asia Standard Time", "(GMT+05:00) Islamabad, Karachi, Tashkent", 185))
            list.Add(New TimeZoneSpecification("India Standard Time", "(GMT+05:30) Chennai, Kolkata, Mumbai, New Delhi", 190))
            list.Add(New TimeZoneSpecification("Nepal Standard Time", "(GMT+05:45) Kathmandu", 193))
            list.Add(New TimeZoneSpecification("N. Central Asia Standard Time", "(GMT+06:00) Almaty, Novosibirsk", 201))
            list.Add(New TimeZoneSpecification("Central Asia Standard Time", "(GMT+06:00) Astana, Dhaka", 195))
            list.Add(New TimeZoneSpecification("Sri Lanka Standard Time", "(GMT+06:00) Sri Jayawardenepura", 200))
            list.Add(New TimeZoneSpecification("Myanmar Standard Time", "(GMT+06:30) Rangoon", 203))
            list.Add(New TimeZoneSpecification("SE Asia Standard Time", "(GMT+07:00) Bangkok, Hanoi, Jakarta", 205))
            list.Add(New TimeZoneSpecification("North Asia Standard Time", "(GMT+07:00) Krasnoyarsk", 207))
            list.Add(New TimeZoneSpecification("China Standard Time", "(GMT+08:00) Beijing, Chongqing, Hong Kong, Urumqi", 210))
            list.Add(New TimeZoneSpecification("North Asia East Standard Time", "(GMT+08:00) Irkutsk, Ulaan Bataar", 227))
            list.Add(New TimeZoneSpecification("Singapore Standard Time", "(GMT+08:00) Kuala Lumpur, Singapore", 215))
            list.Add(New TimeZoneSpecification("W. Australia Standard Time", "(GMT+08:00) Perth", 225))
            list.Add(New TimeZoneSpecification("Taipei Standard Time", "(GMT+08:00) Taipei", 220))
            list.Add(New TimeZoneSpecification("Tokyo Standard Time", "(GMT+09:00) Osaka, Sapporo, Tokyo", 235))
            list.Add(New TimeZoneSpecification("Korea Standard Time", "(GMT+09:00) Seoul", 230))
            list.Add(New TimeZoneSpecification("Yakutsk Standard Time", "(GMT+09:00) Yakutsk", 240))
            list.Add(New TimeZoneSpecification("Cen. Australia Standard Time", "(GMT+09:30) Adelaide", 250))
            list.Add(New TimeZoneSpecification("AUS Central Standard Time", "(GMT+09:30) Darwin", 245))
            list.Add(New TimeZoneSpecification("E. Australia Standard Time", "(GMT+10:00) Brisbane", 260))
            list.Add(New TimeZoneSpecification("AUS Eastern Standard Time", "(GMT+10:00) Canberra, Melbourne, Sydney", 255))
            list.Add(New TimeZoneSpecification("West Pacific Standard Time", "(GMT+10:00) Guam, Port Moresby", 275))
            list.Add(New TimeZoneSpecification("Tasmania Standard Time", "(GMT+10:00) Hobart", 265))
            list.Add(New TimeZoneSpecification("Vladivostok Standard Time", "(GMT+10:00) Vladivostok", 270))
            list.Add(New TimeZoneSpecification("Central Pacific Standard Time", "(GMT+11:00) Magadan, Solomon Is., New Caledonia", 280))
            list.Add(New TimeZoneSpecification("New Zealand Standard Time", "(GMT+12:00) Auckland, Wellington", 290))
            list.Add(New TimeZoneSpecification("Fiji Standard Time", "(GMT+12:00) Fiji, Kamchatka, Marshall Is.", 285))
            list.Add(New TimeZoneSpecification("Tonga Standard Time", "(GMT+13:00) Nuku'alofa", 300))
            list.Add(New TimeZoneSpecification("Azores Standard Time", "(GMT-01:00) Azores", 80))
            list.Add(New TimeZoneSpecification("Cape Verde Standard Time", "(GMT-01:00) Cape Verde Is.", 83))
            list.Add(New TimeZoneSpecification("Mid-Atlantic Standard Time", "(GMT-02:00) Mid-Atlantic", 75))
            list.Add(New TimeZoneSpecification("E. South America Standard Time", "(GMT-03:00) Brasilia", 65))
            list.Add(New TimeZoneSpecification("SA Eastern Standard Time", "(GMT-03:00) Buenos Aires, Georgetown", 70))
            list.Add(New TimeZoneSpecification("Greenland Standard Time", "(GMT-03:00) Greenland", 73))
            list.Add(New TimeZoneSpecification("Newfoundland Standard Time", "(GMT-03:30) Newfoundland", 60))
            list.Add(New TimeZoneSpecification("Atlantic Standard Time", "(GMT-04:00) Atlantic Time (Canada)", 50))
            list.Add(New TimeZoneSpecification("SA Western Standard Time", "(GMT-04:00) Caracas, La Paz", 55))
            list.Add(New TimeZoneSpecification("Pacific SA Standard Time", "(GMT-04:00) Santiago", 56))
            list.Add(New TimeZoneSpecification("SA Pacific Standard Time", "(GMT-05:00) Bogota, Lima, Quito", 45))
            list.Add(New TimeZoneSpecification("Eastern Standard Time", "(GMT-05:00) Eastern Time (US and Canada)", 35))
            list.Add(New TimeZoneSpecification("US Eastern Standard Time", "(GMT-05:00) Indiana (East)", 40))
            list.Add(New TimeZoneSpecification("Central America Standard Time", "(GMT-06:00) Central America", 33))
            list.Add(New TimeZoneSpecification("Central Standard Time", "(GMT-06:00) Central Time (US, Canada)", 20))
            list.Add(New TimeZoneSpecification("Mexico Standard Time", "(GMT-06:00) Guadalajara, Mexico City, Monterrey - Old", 30))
            list.Add(New TimeZoneSpecification("Canada Central Standard Time", "(GMT-06:00) Saskatchewan", 25))
            list.Add(New TimeZoneSpecification("US Mountain Standard Time", "(GMT-07:00) Arizona", 15))
            list.Add(New TimeZoneSpecification("Mexico Standard Time 2", "(GMT-07:00) Chihuahua, La Paz, Mazatlan - Old", 13))
            list.Add(New TimeZoneSpecification("Mountain Standard Time", "(GMT-07:00) Mountain Time (US, Canada)", 10))
            list.Add(New TimeZoneSpecification("Pacific Standard Time", "(GMT-08:00) Pacific Time (US, Canada), Tijuana", 4))
            list.Add(New TimeZoneSpecification("Alaskan Standard Time", "(GMT-09:00) Alaska", 3))
            list.Add(New TimeZoneSpecification("Hawaiian Standard Time", "(GMT-10:00) Hawaii", 2))
            list.Add(New TimeZoneSpecification("Samoa Standard Time", "(GMT-11:00) Midway Island, Samoa", 1))
            list.Add(New TimeZoneSpecification("Dateline Standard Time", "(GMT-12:00) International Date Line West", 0))

            ' Publishing the finished list here makes the whole catalogue visible at once. Calling
            ' InitializeClass again would replace it with fresh instances.
            m_TimeZoneList = list
        End Sub

        ''' <summary>
        ''' Stores the three values as given, with no validation; Nothing or repeated values are
        ''' accepted. The parameter order is name, displayName, index, unlike the field declaration
        ''' order.
        ''' </summary>
        Public Sub New(ByVal name As String, displayName As String, index As Integer)
            m_Index = index
            m_Name = name
            m_DisplayName = displayName
        End Sub

        ''' <summary>
        ''' Integer key matched by GetTimeZone(Integer); it has no relation to the entry's position
        ''' in the list.
        ''' </summary>
        Public ReadOnly Property Index() As Integer
            Get
                Return m_Index
            End Get
        End Property

        Public ReadOnly Property Name() As String
            Get
                Return m_Name
            End Get
        End Property

        Public ReadOnly Property DisplayName() As String
            Get
                Return m_DisplayName
            End Get
        End Property
    End Class


End Namespace
