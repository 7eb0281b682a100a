Namespace EmailTracking
    ''' <summary>
    ''' Declares no members, so profiles behave exactly as ProfileBase.
    ''' </summary>
    Public Class ProfileCommon
        Inherits System.Web.Profile.ProfileBase
    End Class
End Namespace
