Imports System
Imports System.Runtime.InteropServices

''' <summary>
''' IWSEProxy abstracts the IBBWebServiceExtension providing a single point to interact with
''' Available WSEs.
''' </summary>
<Guid("80DE3349-BB1B-46b9-B94D-87DF2044D5B3"), _
    ComVisible(True)> _
Public Interface IWSEProxy


    ''' <summary>Unloads all extensions from memory</summary>
    Sub unloadAssemblies()

    ''' <summary>Loads all extensions into memory.</summary>
    Sub loadAssemblies()

    ''' <summary>Gets the count of the available IBBwebServiceExtension</summary>
    ''' <returns>The count of available extensions.</returns>
    Function count() As Integer

    ''' <summary>
    ''' Gets the ID represented by this item in the collection of IBBwebServiceExtension objects.
    ''' </summary>
    ''' <param name="i">The index location within the collection to locate the extension.</param>
    ''' <returns>The ID of the IBBwebServiceExtension.</returns>
    Function ID(ByVal i As Integer) As String

    ''' <summary>
    ''' Gets the name of the extension to be presented in configuration dialogs.
    ''' </summary>
    ''' <param name="sID">The ID of the Plug In</param>
    ''' <returns>String representing the name of the extension.</returns>
    Function Name(ByVal sID As String) As String

    ''' <summary>
    ''' Gets the verbiage of the extension to be presented in configuration dialogs.
    ''' </summary>
    ''' <param name="sID">The ID of the Plug In</param>
    ''' <returns>String representing the verbiage of the extension.</returns>
    Function Verbiage(ByVal sID As String) As String

    ''' <summary>
    ''' Represent the type of display intended for this WSE.  If the display type is 
    ''' a toolbar, a specific toolbar interface is provided and additional methods invoked.
    ''' In time this will be expanded to other, active areas, such as constituent details 
    ''' pages.
    ''' </summary>
    ''' <param name="sID">The ID of the IBBwebServiceExtension</param>
    Function extensionType(ByVal sID As String) As WSEExtensionTypes

    ''' <summary>
    ''' Gets the count of menu items for the WSE Identified.
    ''' </summary>
    ''' <param name="sID">The PRODUCT_ID GUID of the WSE.</param>
    ''' <returns>The total count of menu items available (0 +)</returns>
    Function MenuItemCount(ByVal sID As String) As Integer

    ''' <summary>
    ''' Gets the MenuText for the specific menu item for the WSE Identified.
    ''' </summary>
    ''' <param name="sID">The PRODUCT_ID GUID of the WSE.</param>
    ''' <param name="iMenuIndex">The index within the menu comlletion.</param>
    ''' <returns>MenuText for the specific menu item for the WSE Identified.</returns>
    Function MenuText(ByVal sID As String, ByVal iMenuIndex As Integer) As String

    ''' <summary>
    ''' Gets the SystemMenuTag for the specific menu item for the WSE Identified.
    ''' </summary>
    ''' <param name="sID">The PRODUCT_ID GUID of the WSE.</param>
    ''' <param name="iMenuIndex">The index within the menu comlletion.</param>
    ''' <returns>SystemMenuTag for the specific menu item for the WSE Identified.</returns>
    Function MenuTag(ByVal sID As String, ByVal iMenuIndex As Integer) As String

    ''' <summary>
    ''' Invokes one of the loaded IBBWebServiceExtension object's InvokeWS method.
    ''' </summary>
    ''' <param name="iHwnd">A handle to a window pointer for interop calls to connect.  Pass 0 for web based calling.</param>
    ''' <param name="sID">The ID of the IBBwebServiceExtension to invoke.</param>
    ''' <param name="oSessionContext">A standard session context object, which will allow the IBBwebServiceExtension to connect to the business object for the current application.</param>
    ''' <param name="oRec">A standard recordid, which will allow the IBBwebServiceExtension to connect to the business object for the current application.</param>
    Function InvokeWS(ByVal iHwnd As Integer, ByVal sID As String, ByVal oSessionContext As Object, Optional ByVal oRec As Object = Nothing, Optional ByVal sMenuTag As String = "") As Object

    ''' <summary>
    ''' Gets the version string in 0.0.0 format of the extension the ID represents.
    ''' </summary>
    ''' <param name="sID">The PRODUCT_ID GUID of the WSE.</param>
    ''' <returns>A string representation of the version number (0.0.0).</returns>
    Function Version(ByVal sID As String) As String


    ''' <summary>
    ''' Gets the filename of teh originating file for the sID.
    ''' </summary>
    ''' <param name="sID">The PRODUCT_ID GUID of the WSE.</param>
    ''' <returns>The filename of the originating file.</returns>
    Function fileName(ByVal sID As String) As String

    ''' <summary>
    ''' Gets the more information webpage from the ID of the WSE.
    ''' </summary>
    ''' <param name="sID">The PRODUCT_ID GUID of the WSE.</param>
    ''' <returns>The more information webpage.</returns>
    Function moreInfoWebPage(ByVal sID As String) As String

    ''' <summary>
    ''' Provides COM callable entry point to initialize the WSE framework.
    ''' </summary>
    ''' <param name="sWSEFolder">A string containing the path to the WSE folder.  JIT Folders and LTR Folders
    ''' both force into the same path as home page, so for a custom folder,
    ''' subscribe this form initCOM() for Client-side clients in COM, the process will look in the customer
    ''' folder first.</param>
    Sub initCOM(ByVal sWSEFolder As String)

    ''' <summary>
    ''' Gets the count of additional files of the WSE.
    ''' </summary>
    ''' <param name="sID">The PRODUCT_ID GUID of the WSE.</param>
    ''' <returns>The count of additional files.</returns>
    Function additionalFileCount(ByVal sId As String) As Integer

    ''' <summary>
    ''' Gets the name of an additional file of the WSE.
    ''' </summary>
    ''' <param name="sID">The PRODUCT_ID GUID of the WSE.</param>
    ''' <param name="iFileInex">The index of the additional file.</param>
    ''' <returns>The name of the additional file.</returns>
    Function additionalFileName(ByVal sId As String, ByVal iFileInex As Integer) As String

    ''' <summary>
    ''' Gets the count of product requirement checks of the WSE.
    ''' </summary>
    ''' <param name="sID">The PRODUCT_ID GUID of the WSE.</param>
    ''' <returns>The count of product requirement checks.</returns>
    Function productIsRequirementCount(ByVal sID As String) As Integer

    ''' <summary>
    ''' Gets a product requirement check of the WSE.
    ''' </summary>
    ''' <param name="sID">The PRODUCT_ID GUID of the WSE.</param>
    ''' <param name="i">The index of the requirement check.</param>
    ''' <returns>The product requirement check.</returns>
    Function getProductIsRequirementCheck(ByVal sID As String, ByVal i As Integer) As Integer


End Interface
