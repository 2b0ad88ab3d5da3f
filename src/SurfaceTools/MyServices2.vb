Namespace SurfaceTools
''' <summary>
''' My under the other names the code uses: MyServices2.Application and MyServices2.Computer are
''' My.Application and My.Computer.
''' </summary>
''' <remarks>
''' A class with shared members, not a module, so that the names Application and Computer are not
''' taken over inside the SurfaceTools namespace.
''' </remarks>
Friend NotInheritable Class MyServices2

    Friend Shared ReadOnly Property Application As Global.My.MyApplication
        Get
            Return Global.My.Application
        End Get
    End Property

    Friend Shared ReadOnly Property Computer As Global.My.MyComputer
        Get
            Return Global.My.Computer
        End Get
    End Property

End Class

''' <summary>
''' My.Settings under the other name the code uses: AppSettings.Settings.
''' </summary>
Friend NotInheritable Class AppSettings

    Friend Shared ReadOnly Property Settings As Global.My.MySettings
        Get
            Return Global.My.Settings
        End Get
    End Property

End Class

''' <summary>
''' The lines a tool writes around its run in the log, as indexes into the tool's BOUNDARY texts.
''' </summary>
Public Enum eBoundary As Integer
    PROD_NAME = 0
    MIDDLE = 1
    END_PROCESS = 2
End Enum
End Namespace
