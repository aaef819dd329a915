Imports System
Imports System.IO

''' <summary>
''' Handles remote assembly loading and instantiation and communication to the IBBwebServiceExtension.
''' </summary>
Public Class CRemoteLoader
    Inherits MarshalByRefObject
    Implements IWSEProxy

#Region "Variables"
    Private moCol As Collection
    ''' <summary>
    ''' Both collections are keyed by extension ID and filled together, one entry each per
    ''' extension.
    ''' </summary>
    Private moColWSE As New Collection
    Private msWSEFolder As String
    Private moColFileNames As New Collection

#End Region

#Region "Methods"

#Region "IWSEProxy"

    ''' <summary>
    ''' Controls client lease time length.
    ''' </summary>
    Public Overrides Function InitializeLifetimeService() As Object
        ' Nothing means an infinite lease, so the proxy held by CWSELoader never expires between
        ' calls. The object lives until its domain is unloaded.
        Return Nothing
    End Function

    ''' <summary>
    ''' Sets the path location of the WSE data folder.
    ''' </summary>
    ''' <param name="sWSEFolder">The folder in which WSE dlls are located.</param>
    Public Sub init(ByVal sWSEFolder As String)

        msWSEFolder = sWSEFolder
        populateInstalledServices()

    End Sub

    ''' <summary>
    ''' Creates and instantiates all LTR items and those in the root WSE folder.
    ''' </summary>
    Private Sub populateInstalledServices()

        Dim loWSE As IBBWebServiceExtension

        ' Only the top level of the folder is searched, for names matching this pattern.
        For Each sFile As String In Directory.GetFileSystemEntries(msWSEFolder, "Eltelix.WSE*.dll")

            Try

                Dim loAssB As System.Reflection.Assembly

                ' Loads into this domain; the file stays loaded until the domain is unloaded.
                loAssB = Reflection.Assembly.LoadFrom(sFile)

                Dim lotp As Type
                Dim lomodule As System.Reflection.Module

                loWSE = Nothing

                For Each lomodule In loAssB.GetModules

                    For Each lotp In lomodule.GetTypes

                        For Each loInterface As Type In lotp.GetInterfaces()

                            ' Type identity applies: an extension matches only if it was built
                            ' against the WSECore assembly loaded in this domain. One assembly may
                            ' hold several extension types, each stored with the same file path.
                            If loInterface Is GetType(IBBWebServiceExtension) Then

                                Try

                                    ' A type that cannot be created, for example one without a
                                    ' public parameterless constructor, is skipped by the empty
                                    ' catch below.
                                    loWSE = CType(Activator.CreateInstance(lotp), IBBWebServiceExtension)

                                    If Not loWSE Is Nothing Then

                                        ' The file name is added first. VB Collection throws on a
                                        ' duplicate key, so a second extension with an existing ID
                                        ' is dropped before reaching moColWSE, and the first one
                                        ' found keeps both entries.
                                        moColFileNames.Add(sFile, loWSE.ID)
                                        moColWSE.Add(loWSE, loWSE.ID)

                                    End If

                                Catch ex As Exception

                                End Try

                            End If

                        Next

                    Next

                Next

            Catch ex As Exception
                ' An error loading or reading an assembly stops the scan of the remaining files
                ' and reaches the caller of init.
                Throw ex
            End Try

        Next

    End Sub

    ''' <summary>
    ''' GetS the count of the ID in the WSE collection.
    ''' </summary>
    Public Function count() As Integer Implements IWSEProxy.count

        Return moColWSE.Count

    End Function

    ''' <summary>
    ''' Gets the ID of the WSE at the index provided.
    ''' </summary>
    ''' <param name="i">The index within the collection or WSEs.</param>
    Public Function ID(ByVal i As Integer) As String Implements IWSEProxy.ID

        Try
            ' Collection indexes start at 1; an out-of-range index returns an empty string.
            Return CType(moColWSE(i), IBBWebServiceExtension).ID()
        Catch ex As Exception
            Return ""
        End Try

    End Function

    ''' <summary>
    ''' Gets the count of menu items for the WSE Identified.
    ''' </summary>
    ''' <param name="sID">The PRODUCT_ID GUID of the WSE.</param>
    ''' <returns>The total count of menu items available (0 +)</returns>
    Public Function MenuItemCount(ByVal sID As String) As Integer Implements IWSEProxy.MenuItemCount

        Return getWSE(sID).MenuItemCount

    End Function

    ''' <summary>
    ''' Gets the SystemMenuTag for the specific menu item for the WSE Identified.
    ''' </summary>
    ''' <param name="sID">The PRODUCT_ID GUID of the WSE.</param>
    ''' <param name="iMenuIndex">The index within the menu comlletion.</param>
    ''' <returns>SystemMenuTag for the specific menu item for the WSE Identified.</returns>
    Public Function MenuTag(ByVal sID As String, ByVal iMenuIndex As Integer) As String Implements IWSEProxy.MenuTag

        Return getWSE(sID).MenuTag(iMenuIndex)

    End Function

    ''' <summary>
    ''' Gets the MenuText for the specific menu item for the WSE Identified.
    ''' </summary>
    ''' <param name="sID">The PRODUCT_ID GUID of the WSE.</param>
    ''' <param name="iMenuIndex">The index within the menu comlletion.</param>
    ''' <returns>MenuText for the specific menu item for the WSE Identified.</returns>
    Public Function MenuText(ByVal sID As String, ByVal iMenuIndex As Integer) As String Implements IWSEProxy.MenuText

        Return getWSE(sID).MenuText(iMenuIndex)

    End Function

    ''' <summary>
    ''' Identifies the extension type for a given IBBWebServiceExtension.
    ''' </summary>
    ''' <param name="sID">The PRODUCT_ID GUID of the WSE.</param>
    ''' <remarks>
    ''' The WSEExtensionType identifies if an extension runs behind attached toolbars,
    ''' or the constituent page for example.  This allows clients to automatate plug ins
    ''' for specific WSE types.
    ''' </remarks>
    Public Function extensionType(ByVal sID As String) As WSEExtensionTypes Implements IWSEProxy.extensionType

        Return getWSE(sID).extensionType

    End Function

    ''' <summary>
    ''' Gets the name of the extension to be displayed in configuration dialogs for the IWSEProxy.
    ''' </summary>
    ''' <param name="sID">The PRODUCT_ID GUID of the WSE.</param>
    Public Function Name(ByVal sID As String) As String Implements IWSEProxy.Name

        Return getWSE(sID).Name

    End Function

    ''' <summary>
    ''' Gets the verbiage of the extension to be displayed in configuration dialogs for the IWSEProxy.
    ''' </summary>
    ''' <param name="sID">The PRODUCT_ID GUID of the WSE.</param>
    Public Function Verbiage(ByVal sID As String) As String Implements IWSEProxy.Verbiage

        Return getWSE(sID).Verbiage

    End Function

    ''' <summary>
    ''' Invokes the IWSEProxy and passes the integer window handle type and active record ID of the invocation point.
    ''' </summary>
    ''' <param name="iHwnd">The handle to the window from which it was invoked.</param>
    ''' <param name="sID">The PRODUCT_ID GUID of the WSE.</param>
    ''' <param name="oRec">A standard RecID object for linkage to business object, if needed.</param>
    Public Function InvokeWS(ByVal iHwnd As Integer, ByVal sID As String, ByVal oSessionContext As Object, Optional ByVal oRec As Object = Nothing, Optional ByVal sMenuTag As String = "") As Object Implements IWSEProxy.InvokeWS

        ' sMenuTag moves to the second argument of the extension's InvokeWS.
        Return getWSE(sID).InvokeWS(iHwnd, sMenuTag, oSessionContext, oRec)

    End Function

    ''' <summary>
    ''' Handles getting a wse from the extensions collection
    ''' </summary>
    ''' <param name="s">The GUID ID.</param>
    Friend Function getWSE(ByVal s As String) As IBBWebServiceExtension

        ' Collection keys are compared without regard to case. An unknown ID throws
        ' ArgumentException, which every ID-based member passes back to the caller.
        Return CType(moColWSE(s), IBBWebServiceExtension)

    End Function

    ''' <summary>
    ''' Explicitly releases all extensions in the memory managed AppDomain.
    ''' </summary>
    Public Sub unloadAssemblies() Implements IWSEProxy.unloadAssemblies

        Dim loWSE As IBBWebServiceExtension
        For Each loWSE In moColWSE
            ' Runs before CWSELoader unloads the domain, while extension threads can still be
            ' stopped.
            loWSE.closeDown()
        Next
        ' After this the loader cannot be used again; loadAssemblies creates a new one in a new
        ' domain.
        moColFileNames = Nothing
        moColWSE = Nothing
        moCol = Nothing

    End Sub

    ''' <summary>
    ''' Not used by the remote loader; extensions are loaded by init.
    ''' </summary>
    Public Sub loadAssemblies() Implements IWSEProxy.loadAssemblies

    End Sub

    ''' <summary>
    ''' Gets the version string in 0.0.0 format of the extension the ID represents.
    ''' </summary>
    ''' <param name="sID">The PRODUCT_ID GUID of the WSE.</param>
    ''' <returns>A string representation of the version number (0.0.0).</returns>
    Public Function Version(ByVal sID As String) As String Implements IWSEProxy.Version

        Version = getWSE(sID).Version

    End Function

    ''' <summary>
    ''' Gets the filename of teh originating file for the sID.
    ''' </summary>
    ''' <param name="sID">The PRODUCT_ID GUID of the WSE.</param>
    ''' <returns>The full path of the originating file.</returns>
    Public Function fileName(ByVal sID As String) As String Implements IWSEProxy.fileName

        ' Returns the full path from the folder scan, not only the file name.
        Return CType(moColFileNames(sID), String)

    End Function

    ''' <summary>
    ''' COM setup is done by CWSELoader; nothing is needed here.
    ''' </summary>
    Public Sub initCOM(ByVal sWSEFolder As String) Implements IWSEProxy.initCOM


    End Sub

    Public Function moreInfoWebPage(ByVal sID As String) As String Implements IWSEProxy.moreInfoWebPage

        Return getWSE(sID).moreInfoWebPage()

    End Function

    Public Function additionalFileCount(ByVal sId As String) As Integer Implements IWSEProxy.additionalFileCount

        Return getWSE(sId).additionalFileCount()

    End Function

    Public Function additionalFileName(ByVal sId As String, ByVal iFileInex As Integer) As String Implements IWSEProxy.additionalFileName

        Return getWSE(sId).additionalFileName(iFileInex)

    End Function

    Public Function getProductIsRequirementCheck(ByVal sID As String, ByVal i As Integer) As Integer Implements IWSEProxy.getProductIsRequirementCheck

        Return getWSE(sID).getProductIsRequirementCheck(i)

    End Function

    Public Function productIsRequirementCount(ByVal sID As String) As Integer Implements IWSEProxy.productIsRequirementCount
        Return getWSE(sID).productIsRequirementCount()
    End Function
#End Region

#End Region

End Class
