Imports System.Net

Public Class cDetectInternet

    Private Const URL = "http://m.yahoo.com"

    ''' <summary>
    ''' Returns True only when a GET to URL answers 200. GetResponse throws on network failure and
    ''' on a 4xx or 5xx status, and the Catch turns that into False.
    ''' </summary>
    Public Shared Function DetectInternet() As Boolean
        Dim request As HttpWebRequest = Nothing
        Dim response As HttpWebResponse = Nothing
        Dim isConnected As Boolean = False

        Try
            'Create the http request webrequest
            request = DirectCast(System.Net.HttpWebRequest.Create(URL), HttpWebRequest)

            'Set the httpwebreponse item with the webrequest
            response = DirectCast(request.GetResponse(), HttpWebResponse)

            'If we cant get a 200 result then there isnt a connection
            If response.StatusCode = 200 Then
                isConnected = True
            Else
                isConnected = False
            End If

            'Flush the httpwebrequest etc
            request = Nothing
            response.Close()
            response = Nothing

        Catch
            isConnected = False
        End Try

        Return isConnected
    End Function
End Class
