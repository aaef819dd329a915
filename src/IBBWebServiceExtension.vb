Imports System
''' <summary>
''' IBBWebServiceExtension provides the basic framework for Web Service Extensions for 
''' Third Party and Enterprise developers.
''' </summary>
Public Interface IBBWebServiceExtension

    ''' <summary>
    ''' GUID representation of this WSD's ID.  Do not allow multiple versions of the same
    ''' extension to have different ID objects.
    ''' </summary>
    Function ID() As String

    ''' <summary>
    ''' Change minor (Version.Minor.n) for safe upgrades, and major (Version.Minor) for
    ''' possibly disruptive upgrades.
    ''' </summary>
    Function Version() As String

    ''' <summary>
    ''' loads a WSE, passes a session context for the context of operations in scope
    ''' </summary>
    ''' <param name="oSc"></param>
    Sub init(ByVal oSc As Object, ByVal o As Object)

    ''' <summary>
    ''' Get the name for display on the client.
    ''' </summary>
    Function Name() As String

    ''' <summary>
    ''' Get the verbiage for display on the client.
    ''' </summary>
    Function Verbiage() As String

    ''' <summary>
    ''' Get the total number of menu items for display by the client.
    ''' </summary>
    Function MenuItemCount() As Integer

    ''' <summary>
    ''' Get the menu verbiage attached to each associated menu item.
    ''' </summary>
    ''' <param name="i"></param>
    Function MenuText(ByVal i As Integer) As String

    ''' <summary>
    ''' Get the system tags for each menu items, for cross reference with the client.
    ''' </summary>
    ''' <param name="i"></param>
    Function MenuTag(ByVal i As Integer) As String

    ''' <summary>
    ''' Commands the WSE to invoke logic, a display form or just run a series of commands.
    ''' </summary>
    Function InvokeWS(ByVal iHwnd As Integer, ByVal sMenuTag As String, ByVal oSessionContext As Object, Optional ByVal oRec As Object = Nothing) As Boolean

    ''' <summary>
    ''' Commands the WSE to clean up and close any active threads.
    ''' </summary>
    Sub closeDown()

    ''' <summary>
    ''' Gets the more information web page of the extension.
    ''' </summary>
    Function moreInfoWebPage() As String

    ''' <summary>
    ''' Requests the additional info string at the given index.
    ''' </summary>
    ''' <param name="i"></param>
    Function additonalInfoStrings(ByVal i As Integer) As String

    ''' <summary>
    ''' Get the enumerated type of the extension
    ''' </summary>
    Function extensionType() As WSEExtensionTypes

    ''' <summary>
    ''' Get the count of additional files of the extension.
    ''' </summary>
    Function additionalFileCount() As Integer

    ''' <summary>
    ''' Get the name of the additional file at the given index.
    ''' </summary>
    Function additionalFileName(ByVal iFileIndex As Integer) As String

    ''' <summary>
    ''' Get the count of product requirement checks of the extension.
    ''' </summary>
    Function productIsRequirementCount() As Integer

    ''' <summary>
    ''' Get the product requirement check at the given index.
    ''' </summary>
    Function getProductIsRequirementCheck(ByVal i As Integer) As Integer

End Interface
