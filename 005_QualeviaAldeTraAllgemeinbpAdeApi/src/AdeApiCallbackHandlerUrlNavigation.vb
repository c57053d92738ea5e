''' <summary>
''' Callbacks the portal signals by navigating to a callback address instead of calling the
''' scripting object: Callback reports them and tells the window to cancel that navigation.
''' </summary>
Public Class AdeApiCallbackHandlerUrlNavigation

    Public Event CallbackReceived(ByVal callbackType As AdeCallbackType, ByVal callbackUri As Uri)

    ''' <summary>
    ''' True (cancel the navigation) for a callback address, False for any other page.
    ''' </summary>
    Public Function Callback(ByVal uri As Uri) As Boolean
        Dim type As AdeCallbackType = AdeApi.GetCallbackType(uri)
        If type = AdeCallbackType.None Then Return False
        RaiseEvent CallbackReceived(type, uri)
        Return True
    End Function

End Class
