' Feeds the draft screen: loadGetLogo returns the league logo, the season, one of three random
' sets of ten intro lines, the names of the ten players with TeamID 500 holding the most credits,
' and logo paths for draft ranks 1 to 3. While ranking those players it fills the instance fields
' iRookies and iRookieCred. loadGetRookie then reads iRookies by the requested spot to choose that
' player's college or country image. loadGetLogo must therefore run first on the same instance, or
' every slot is 0 and loadGetRookie returns an empty image.
Imports System.Net.Mail

Public Class cs_draft
    Inherits ElectricUI.BasePageHandler

    ''' <summary>
    ''' Slots 1 to 10 hold 1-based PlayerList positions, best first, with 0 meaning empty; slot 0 is
    ''' never written and stays 0.
    ''' </summary>
    Dim iRookies(10) As Integer
    ''' <summary>
    ''' Credits parallel to iRookies, kept in descending order so a linear scan finds each insertion
    ''' point.
    ''' </summary>
    Dim iRookieCred(10) As Integer

    Public Overrides Sub OnLoadEnd(webui As ElectricUI.WebUI, queryStringParams As Specialized.NameValueCollection)
        MyBase.OnLoadEnd(webui, queryStringParams)


    End Sub

#Region "functions"

    Function loadGetLogo(webui As ElectricUI.WebUI, jsonObj As Object) As Object
        '------------------------------------------------------------------------------------
        'Select random text and select the top rookies in the league
        '------------------------------------------------------------------------------------
        Dim data As New Dictionary(Of String, Object)
        Dim diskstring As String
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim sText As String
        Dim iCredits As Integer


        diskstring = "disk://graphics/logos/" & League.GetLeagueLogoPath(1)
        data.Add("logo", diskstring)
        data.Add("season", League.SeasonID)


        Dim iRnd As Integer
        ' Each branch fills introtext1 to introtext10; any value other than 1, 2 or 3 adds none of
        ' them.
        iRnd = ModGlobals.RandomRange(1, 3)
        If iRnd = 1 Then
            data.Add("introtext1", "With a single pick")
            data.Add("introtext2", "futures can be changed")
            data.Add("introtext3", "dynasties can rise")
            data.Add("introtext4", "or hopes can be dashed")
            data.Add("introtext5", "For " & League.NumTeams & " teams")
            data.Add("introtext6", "their future begins now")
            data.Add("introtext7", "Which of these players")
            data.Add("introtext8", "will rise to the challenge")
            data.Add("introtext9", "Their time is now")
            data.Add("introtext10", "Who will be #1?")
        ElseIf iRnd = 2 Then
            data.Add("introtext1", "In this game")
            data.Add("introtext2", "one player can be all it takes")
            data.Add("introtext3", "to give hope to a fanbase")
            data.Add("introtext4", "to electrify a city")
            data.Add("introtext5", "to revive a franchise")
            data.Add("introtext6", "to build a dynasty")
            data.Add("introtext7", "A single choice")
            data.Add("introtext8", "that can shape a decade")
            data.Add("introtext9", "Who will change their fortunes forever?")
            data.Add("introtext10", "A new era begins now")
        ElseIf iRnd = 3 Then
            data.Add("introtext1", "Tonight a single name")
            data.Add("introtext2", "can lift an entire city")
            data.Add("introtext3", "He brings hope to a franchise")
            data.Add("introtext4", "Will he leave the fans in awe")
            data.Add("introtext5", "or will he leave them wondering")
            data.Add("introtext6", "what could have been")
            data.Add("introtext7", "Which player will become")
            data.Add("introtext8", "the next great " & League.GetSaveName(1) & " player?")
            data.Add("introtext9", "A city cries out for a star")
            data.Add("introtext10", "Who will answer the call?")
        End If

        ' Get top 10 rookies and add to menu
        For i = 1 To 10
            ' The arrays persist on the instance between calls, so they are cleared; otherwise new
            ' players would be ranked against stale entries.
            iRookies(i) = 0
            iRookieCred(i) = 0
        Next
        For i = 1 To PlayerList.Count
            With PlayerList.Item(i)
                ' Insertion sort into ten slots: the player takes the first slot with strictly
                ' fewer credits, lower entries shift down and slot 10 drops off. Empty slots hold
                ' 0, so a player with 0 or fewer credits is never placed, and on a tie the earlier
                ' PlayerList entry stays ahead.
                If .TeamID = 500 Then
                    iCredits = .Credits
                    For j = 1 To 10
                        If iCredits > iRookieCred(j) Then
                            ' Example: slots hold 50 and 30 and the player has 40; slot 2 matches,
                            ' slots 3 to 10 take the values of 2 to 9, and slot 2 becomes 40.
                            For k = 10 To j + 1 Step -1
                                iRookieCred(k) = iRookieCred(k - 1)
                                iRookies(k) = iRookies(k - 1)
                            Next
                            iRookieCred(j) = iCredits
                            iRookies(j) = i
                            ' Setting j to 10 makes this the last pass, so the player is inserted
                            ' once.
                            j = 10
                        End If
                    Next
                End If
            End With
        Next

        For i = 1 To 10
            ' Empty slots give an empty string, so rookietext1 to rookietext10 are always present.
            If iRookies(i) > 0 Then
                sText = PlayerList.Item(iRookies(i)).GetFirstName & " " & PlayerList.Item(iRookies(i)).GetLastName
            Else
                sText = ""
            End If
            data.Add("rookietext" & i, sText)
        Next

        ' Get logos for top 3 teams
        For i = 1 To TeamList.Count
            ' A rank with no team leaves its logopick key absent; two teams sharing a rank make
            ' Dictionary.Add throw on the duplicate key.
            If TeamList.Item(i).DraftRank = 1 Then
                diskstring = "disk://graphics/logos/" & TeamList.Item(i).GetLogoPath
                data.Add("logopick1", diskstring)
            ElseIf TeamList.Item(i).DraftRank = 2 Then
                diskstring = "disk://graphics/logos/" & TeamList.Item(i).GetLogoPath
                data.Add("logopick2", diskstring)
            ElseIf TeamList.Item(i).DraftRank = 3 Then
                diskstring = "disk://graphics/logos/" & TeamList.Item(i).GetLogoPath
                data.Add("logopick3", diskstring)
            End If
        Next

        Return data

    End Function

    Function loadGetRookie(webui As ElectricUI.WebUI, jsonObj As Object) As Object
        Dim data As New Dictionary(Of String, Object)
        Dim diskstring As String
        Dim spot As Integer
        Dim rookie As clsPlayer
        Dim college As String

        ' spot picks a slot filled by loadGetLogo; 0 always reaches the empty check, and anything
        ' outside 0 to 10 is outside the array.
        spot = ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "spot", Nothing)
        ' A spot that loadGetLogo left empty has no rookie to show.
        If iRookies(spot) = 0 Then
            data.Add("rookieimage", "")
            Return data
        End If
        rookie = PlayerList.Item(iRookies(spot))

        'Get college logo
        college = rookie.GetCollege

        ' Only these two spellings mean no college: a country number above 1 gives its flag if the
        ' file exists, else an empty string; otherwise the DDSPB.png default.
        If college = "none" Or college = "None" Then
            If rookie.Country > 1 Then
                If fileExists(My.Application.Info.DirectoryPath & "/app/disk/graphics/flags/" & CountryList.Item(rookie.Country).GetCollegeLogo) = True Then
                    diskstring = "disk://graphics/flags/" & CountryList.Item(rookie.Country).GetCollegeLogo
                Else
                    diskstring = ""
                End If
            Else
                diskstring = "disk://graphics/logos/DDSPB.png"
            End If
        Else
            ' A known college falls back to the default logo when its file is missing under
            ' League.GetLogoPath; an unknown name falls back to the country flag or an empty
            ' string.
            If CollegeList.Contains(college) Then
                If fileExists(League.GetLogoPath & "collegelogos/" & CollegeList.Item(college).GetCollegeLogo) Then
                    diskstring = "disk://graphics/logos/collegelogos/" & CollegeList.Item(college).GetCollegeLogo
                Else
                    diskstring = "disk://graphics/logos/DDSPB.png"
                End If
            Else
                If (fileExists(My.Application.Info.DirectoryPath & "/app/disk/graphics/flags/" & CountryList.Item(rookie.Country).GetCollegeLogo) = True) Then
                    diskstring = "disk://graphics/flags/" & CountryList.Item(rookie.Country).GetCollegeLogo
                Else
                    diskstring = ""
                End If
            End If
        End If
        data.Add("rookieimage", diskstring)

        rookie = Nothing
        Return data

    End Function


#End Region
End Class
