Public Class user_import_settings

    'íàñòðîéêè äëÿ èìïîðòà

    Public SaveGameFile As String = "" 'ïóòü ê ñêàíèðóåìîé èãðå

    Public AutoImport As Boolean = False 'àâòîìàòè÷åñêàÿ íàñòðîéêà èìïîðòà

    Public UpdatingUniverse As Boolean = True 'îáíîâëÿòü âñåëåííóþ
    Public ImportingUserStations As Boolean = True 'èìïîðòèðîâàòü ïîëüçîâàòåëüñêèå ñòàíöèè
    Public UpdatingUserStations As Boolean = True 'îáíîâëÿòü ïîëüçîâàòåëüñêèå ñòàíöèè

    ''' <summary>
    ''' Values start at 1, so 0 is not a member. The default is Confirmation.
    ''' </summary>
    Public Enum ImportExceptionsHandling As Integer
        OverloadStations = 1 'ïåðåãðóæàòü ñòàíöèè
        DeleteStationLocation = 2 'óäàëÿòü ðàñïîëîæåíèå ñòàíöèé
        Confirmation = 3 'ñïðàøèâàòü ïîäòâåðæäåíèå
    End Enum

    Public ExceptionsHandlings As ImportExceptionsHandling = ImportExceptionsHandling.Confirmation 'îáðàáàòûâàòü èñêëþ÷åíèÿ

    ''' <summary>
    ''' All fields are value types or strings, so the copy shares no mutable state.
    ''' </summary>
    Public Shadows Function Clone() As user_import_settings

        Return MemberwiseClone()
    End Function

End Class
