Imports WSECore

''' <summary>
''' A sample extension: the part a plug-in author writes. WSECore creates it with its public
''' parameterless constructor in the loader's AppDomain.
''' </summary>
Public Class SampleExtension
    Implements IBBWebServiceExtension

    ''' <summary>
    ''' The two arrays are parallel: entry i of msMenuText is the caption for the tag at entry i of
    ''' msMenuTag, so both must keep the same length and order, because MenuItemCount counts only
    ''' msMenuText.
    ''' </summary>
    Private ReadOnly msMenuText As String() = {"Say hello", "Show record"}
    Private ReadOnly msMenuTag As String() = {"SAMPLE_HELLO", "SAMPLE_RECORD"}

    ''' <summary>
    ''' The ID is returned exactly as written, and the tests look the extension up by this string,
    ''' so changing it changes how hosts address this extension.
    ''' </summary>
    Public Function ID() As String Implements IBBWebServiceExtension.ID
        Return "{6F1B2C3D-4E5F-4A6B-8C7D-9E0F1A2B3C4D}"
    End Function

    Public Function Version() As String Implements IBBWebServiceExtension.Version
        Return "1.0.0"
    End Function

    Public Sub init(ByVal oSc As Object, ByVal o As Object) Implements IBBWebServiceExtension.init
    End Sub

    Public Function Name() As String Implements IBBWebServiceExtension.Name
        Return "Sample extension"
    End Function

    Public Function Verbiage() As String Implements IBBWebServiceExtension.Verbiage
        Return "Shows how an extension is written and loaded."
    End Function

    Public Function MenuItemCount() As Integer Implements IBBWebServiceExtension.MenuItemCount
        Return msMenuText.Length
    End Function

    ''' <summary>
    ''' Indexes run from 0 to MenuItemCount - 1, and any other index throws IndexOutOfRangeException
    ''' from the array; MenuTag below follows the same rule.
    ''' </summary>
    Public Function MenuText(ByVal i As Integer) As String Implements IBBWebServiceExtension.MenuText
        Return msMenuText(i)
    End Function

    Public Function MenuTag(ByVal i As Integer) As String Implements IBBWebServiceExtension.MenuTag
        Return msMenuTag(i)
    End Function

    ''' <summary>
    ''' Logs the call to the console, then returns True only when sMenuTag is one of this
    ''' extension's own tags, compared case-sensitively by Array.IndexOf. For example, SAMPLE_HELLO
    ''' gives index 0 and True, while OTHER gives -1 and False. A missing record is printed as
    ''' (none).
    ''' </summary>
    Public Function InvokeWS(ByVal iHwnd As Integer, ByVal sMenuTag As String, ByVal oSessionContext As Object, Optional ByVal oRec As Object = Nothing) As Boolean Implements IBBWebServiceExtension.InvokeWS
        Console.WriteLine("Sample extension invoked: menu tag {0}, session context {1}, record {2}", sMenuTag, oSessionContext, If(oRec, "(none)"))
        Return Array.IndexOf(msMenuTag, sMenuTag) >= 0
    End Function

    Public Sub closeDown() Implements IBBWebServiceExtension.closeDown
        Console.WriteLine("Sample extension closes down.")
    End Sub

    Public Function moreInfoWebPage() As String Implements IBBWebServiceExtension.moreInfoWebPage
        Return "https://example.com/sample-extension"
    End Function

    Public Function additonalInfoStrings(ByVal i As Integer) As String Implements IBBWebServiceExtension.additonalInfoStrings
        Return ""
    End Function

    Public Function extensionType() As WSEExtensionTypes Implements IBBWebServiceExtension.extensionType
        Return WSEExtensionTypes.wsx_ModalUI
    End Function

    Public Function additionalFileCount() As Integer Implements IBBWebServiceExtension.additionalFileCount
        Return 1
    End Function

    ''' <summary>
    ''' Returns the same name for every index, which fits additionalFileCount reporting a single
    ''' file.
    ''' </summary>
    Public Function additionalFileName(ByVal iFileIndex As Integer) As String Implements IBBWebServiceExtension.additionalFileName
        Return "SampleExtension.config"
    End Function

    Public Function productIsRequirementCount() As Integer Implements IBBWebServiceExtension.productIsRequirementCount
        Return 1
    End Function

    ''' <summary>
    ''' Returns the same value for every index, and productIsRequirementCount reports one check, so
    ''' callers read it at index 0.
    ''' </summary>
    Public Function getProductIsRequirementCheck(ByVal i As Integer) As Integer Implements IBBWebServiceExtension.getProductIsRequirementCheck
        Return 7
    End Function

End Class
