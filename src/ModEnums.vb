''' <summary>
''' Enumerations whose values the code also compares as plain numbers.
''' </summary>
Public Module ModEnums

    ''' <summary>
    ''' Rating slots used by the rookie generator: the shot plan (preferences and locations) lives
    ''' in slot 1, the overall (potential) ratings in slot 2.
    ''' </summary>
    Public Enum ePlayStyle
        OffensePlan = 1
        Overall = 2
    End Enum

    ''' <summary>
    ''' Game types of CSimEngine.GameType (…Sim) and GamePlayType (…Play, a game the user watches),
    ''' as both engines read them: 1/3 regular season, 2/4 playoffs, 5 summer league (days up to
    ''' 26), 6 the SummerTeamList games (All-Star and rookie games), 7/10 European league games,
    ''' 8/11 European cup games, 9/12 European playoffs (types 7 and up play 10-minute quarters).
    ''' dayschedule picks RegularSeason up to day 26, PostSeason(Play) to day 296 and Draft(Play)
    ''' after it.
    ''' </summary>
    Public Enum GameTypes
        PostSeason = 1
        Draft = 2
        PostSeasonPlay = 3
        DraftPlay = 4
        RegularSeason = 5
        SummerSim = 6
        SummerLeague = 6
        MPLLongJsonSim = 7
        MPLJsonSim = 8
        MPLPostSeason = 9
        MPLLongJsonPlay = 10
        MPLJsonPlay = 11
        MPLPostSeasonPlay = 12
    End Enum

    ''' <summary>
    ''' GamePlayType of the tournament maker's games: the live game page writes their result back
    ''' to the tournament (type 100); a single exhibition (matchupmaker) is 0.
    ''' </summary>
    Public Enum gamemodes
        Exhibition = 100
    End Enum

    ''' <summary>
    ''' League.SimStyle: PartialSim pauses after every game, SkipNotMyGames after games of
    ''' human-owned teams; the default 1 does not pause.
    ''' </summary>
    Public Enum SimSpeed
        PartialSim = 2
        SkipNotMyGames = 3
    End Enum

    ''' <summary>
    ''' LeagueIDs: 1 the pro league, 2 the development league.
    ''' </summary>
    Public Enum eLeagues
        NBA = 1
        DLeague = 2
    End Enum

    ''' <summary>
    ''' iType of modMedia.GenMedia: 1 a trade demand (an irate player), 7 complaints about playing
    ''' time after a game.
    ''' </summary>
    Public Enum eMediaType
        Incident_IRate = 1
        Quote_Postgame = 7
    End Enum

    ''' <summary>
    ''' The first and last InjuryID of the injuries (0 is healthy). 55, the last, sits a player out
    ''' of every game; the injury reports list 1 to 55.
    ''' </summary>
    Public Enum enumInjury
        Sore_1 = 1
        Retired_Permanent = 55
    End Enum

End Module

Public Module ModStatEnums
End Module

Public Module Tables
End Module

Public Module TagNames
End Module

Public Class clsEnumerators
End Class

Public Class DDS_Enum
    ''' <summary>
    ''' Depth chart slots of the starters, the same numbers as Position.
    ''' </summary>
    Public Enum POSN
        PG = 1
        SG = 2
        SF = 3
        PF = 4
        C = 5
    End Enum
End Class

Namespace pbaengine
    Public Class Defined
        ''' <summary>
        ''' League.GameType: 0 is the challenge mode, where the user coaches one team.
        ''' </summary>
        Public Enum enumGameType
            gtCoach = 0
        End Enum
    End Class
End Namespace
