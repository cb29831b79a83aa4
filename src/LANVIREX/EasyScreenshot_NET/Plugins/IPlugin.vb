Imports System.Drawing
Imports System.IO
Namespace EasyScreenshot_NET.Plugins
    ''' <summary>
    ''' Defines the functions the host can expect from the plugin
    ''' </summary>
    Public Interface IPlugin

        #Region "General Information"
        ''' ------------------------------------------------------------
        ''' <summary>
        '''  Bind the plugin and the host
        ''' </summary>
        ''' <param name="h">Reference to the host interface</param>
        ''' <remarks>You'll almost definitely want to save the reference
        ''' and do some initial setup</remarks>
        Sub Bind(ByVal h As IHost)
        ''' ------------------------------------------------------------

        ''' ------------------------------------------------------------
        ''' <summary>
        '''  Gets the plugin's icon
        ''' </summary>
        ''' <value>A 32x32px icon for the plugin or null to use the host's default</value>
        ''' <remarks>You may ensure that the icon is converted before returning it</remarks>
        ReadOnly Property Icon() As Image
        ''' ------------------------------------------------------------

        ''' ------------------------------------------------------------
        ''' <summary>
        '''  Gets the plugin's name
        ''' </summary>
        ''' <value>The plugin's name e.g. "Ftp Plugin"</value>
        ReadOnly Property Name() As String
        ''' ------------------------------------------------------------

        ''' ------------------------------------------------------------
        ''' <summary>
        '''  Gets the plugin's version
        ''' </summary>
        ''' <value>The plugin's version to allow checking for updates</value>
        ReadOnly Property Version() As System.Version
        ''' ------------------------------------------------------------

        ''' ------------------------------------------------------------
        ''' <summary>
        '''  Gets the plugin's description
        ''' </summary>
        ''' <value>It may tell what it does and what it needs to work</value>
        ReadOnly Property Description() As String
        ''' ------------------------------------------------------------

        ''' ------------------------------------------------------------
        ''' <summary>
        '''  Gets a value indicating whether the plugin provides options
        ''' </summary>
        ''' <value>false if the plugin uses all default settings and does
        ''' not provide an option editor</value>
        Readonly Property HasOptions() As Boolean
        ''' ------------------------------------------------------------

        #End Region

        #Region "Option handling"

        ''' ----------------------------------------------------------------
        '''<summary>
        ''' Gets the default option collection of the plugin
        '''</summary>
        '''<remarks>The returned string has to be in the form "Option=Value"
        ''' (newline separated) or simply ""</remarks>
        Readonly Property DefaultOptions() As String
        ''' ----------------------------------------------------------------

        #End Region

        #Region "Auto Update"

        ''' <summary>
        ''' Kind
        ''' </summary>
        Enum UpdateTypes As Byte
            ''' <summary>
            ''' None is 0, so an uninitialized UpdateTypes value means no update handling at all.
            ''' These Byte enums are compiled into plugins as constants, so add members only at the
            ''' end.
            ''' </summary>
            None
            ''' <summary>Host checks for update</summary>
            Manifest
            ''' <summary>Plugin checks for update</summary>
            Custom
        End Enum
        Readonly Property UpdateType() As UpdateTypes
        Readonly Property AutoUpdateManifest() As Uri

        ''' <summary>
        ''' NotAvailable is 0, so a default result reports that no update exists rather than that
        ''' one is available.
        ''' </summary>
        Enum UpdateCheckResult As Byte
            NotAvailable
            Available
            ''' <summary>
            ''' The brackets are needed because Error is a Visual Basic keyword.
            ''' </summary>
            [Error]
            ''' <summary>
            ''' UserAbort is a separate value from Error, so a cancelled check stays distinguishable
            ''' from a failed one.
            ''' </summary>
            UserAbort
        End Enum
        ''' <summary>
        ''' The Byte type admits values with no named member, so a caller may receive a result
        ''' outside the four listed.
        ''' </summary>
        Function CustomAutoUpdateCheck() As UpdateCheckResult


        ''' <summary>
        ''' Failure is 0, so an uninitialized UpdateResult reads as a failed download and never as
        ''' success.
        ''' </summary>
        Enum UpdateResult As Byte
            Failure
            Success
            ''' <summary>
            ''' UserAbort is 2 here but 3 in UpdateCheckResult, and 2 there is Error. Because the
            ''' numbering differs, values must not be cast from one of these enums to the other.
            ''' </summary>
            UserAbort
        End Enum
        Function CustomAutoUpdateDownload() As UpdateResult
        #End Region

        #Region "External"
        ''' ----------------------------------------------------------------
        '''<summary>
        ''' Process a new screenshot
        '''</summary>
        '''<param name="filename">Shortish title used for presentation</param>
        '''<param name="image">Reference to the screenshot to upload</param>
        '''<param name="data">A stream containing the image as png</param>
        '''<remarks>Allows to upload the screenshot, you can treat all
        ''' screenshots as jobs, e.g. adding them to the queue and starting
        ''' parallel processing (but obviously there exist storage limits)
        '''<para>will only be called if needed</para></remarks>
        Sub ProcessImage(ByVal filename As String, ByVal image As Image, _
         ByVal data As MemoryStream)
        ''' ----------------------------------------------------------------

        ''' ----------------------------------------------------------------
        '''<summary>
        ''' Open Options
        '''</summary>
        '''<remarks>Opens the plugins options panel
        '''<para>The panel should be interactive so you can simply have a
        ''' user control and edit (and load/save values) directly
        ''' through a reference to the control</para>
        '''<para>will only be called if needed</para></remarks>
        Sub ShowOptions()
        ''' ----------------------------------------------------------------

        Sub AbortUpload()


        #End Region

    End Interface
End Namespace
