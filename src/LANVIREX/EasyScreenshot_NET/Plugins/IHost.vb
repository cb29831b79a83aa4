Imports System.Drawing
Imports System.Windows.Forms
Namespace EasyScreenshot_NET.Plugins
''' <summary>
''' Defines the functions plugins can expect from the host
''' </summary>
''' <remarks>
''' Can also be used to ensure compatibility at short notice
''' </remarks>
Public Interface IHost
    
    #Region "Feedback functions"

    ''' <summary>
    ''' Opens a simple balloon notification with the specified properties
    ''' </summary>
    ''' <param name="title">Title text (almost bold)</param>
    ''' <param name="text">Main text</param>
    ''' <param name="image">The picture to use as icon (auto-sized)</param>
    ''' <param name="balloonimage">The standard image to use as icon if not image was given (default behaviour is to use "info")</param>
    Sub Notify(ByVal title As String, ByVal text As String, ByVal image As Image, ByVal balloonimage As ToolTipIcon)

    ''' <summary>
    ''' Opens a Notification Form with the specified properties
    ''' </summary>
    ''' <param name="notification">Reference to a notification window or null (=create a new one) </param>
    ''' <param name="title">Title text (almost bold)</param>
    ''' <param name="text">Main text</param>
    ''' <param name="image">The picture to use as icon (auto-sized)</param>
    ''' <param name="balloonimage">The standard image to use as icon if not image was given (default behaviour is to use "info")</param>
    ''' <param name="progress">-1 for no progressbar or a value between 0 and 1 for a progressbar</param>
    ''' <param name="close">If true, the host is going to trigger the hiding of the notification.</param>
    Function ComplexNotify(ByVal notification As System.Windows.Forms.Form, ByVal title As String, ByVal text As String, ByVal image As Image, ByVal balloonimage As ToolTipIcon, ByVal progress As Double, ByVal close As Boolean) As System.Windows.Forms.Form

    ''' <summary>
    ''' States to use with Notifications
    ''' </summary>
    Enum States
        ''' <summary>
        ''' Members take the values 0 to 4 in this order. Enum values are compiled into callers, so
        ''' add new states only at the end; reordering would make plugins built against the old list
        ''' report the wrong state.
        ''' </summary>
        Connecting
        Uploading
        ''' <summary>
        ''' The brackets are needed because Error is a Visual Basic keyword; callers still write
        ''' States.Error.
        ''' </summary>
        [Error]
        Abort
        ''' <summary>
        ''' Success is 4. A default, uninitialized States value is 0, so it reads as Connecting and
        ''' never as Success.
        ''' </summary>
        Success
    End Enum

    ''' <summary>
    ''' Opens a Upload Notification Form with the specified properties
    ''' </summary>
    ''' <param name="state">See IHost.States</param>
    ''' <param name="title">Short description</param>
    ''' <param name="body">Detailed description/error message</param>
    ''' <param name="progress">-1 for no progressbar or a value between 0 and 1 for a progressbar</param>
    ''' <param name="close">If true, the host is going to trigger the hiding of the notification.</param>
    Sub UploadReport(ByVal state As States, ByVal title As String, ByVal body As String, ByVal progress As Double, ByVal close As Boolean)

    #End Region

    #Region "Option Update"

    ''' <summary>
    ''' Notify the host that the user wants to change serveral options
    ''' </summary>
    Sub BeginOptionsUpdate()

    ''' <summary>
    ''' Notify the host that the user changed the options
    ''' </summary>
    Sub EndOptionsUpdate()

    #End Region

    #Region "State retreiveal"

    ''' ----------------------------------------------------------------
    '''<summary>
    '''  Allows to get host options
    '''</summary>
    '''<param name="name">Name of option e.g. "LocalFolder"</param>
    '''<remarks>You are free to throw exceptions if the option does
    ''' not exist</remarks>
    Default Property [Option](ByVal name As String) As Object
        ''' ------------------------------------------------------------

    #End Region

End Interface
End Namespace
