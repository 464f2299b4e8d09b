' Global state and record structures for the program's horse entries, drafts and results, plus a
' resource accessor for an icon. The module holds entries, a two-slot draft array, flags and a
' shared Shift_JIS encoding, all reachable from anywhere in the program. ENTRY records own arrays
' of HORSE, and DRAFT records own arrays of OWNER and RESULT. In the Resources module, the
' ResourceManager is created on first use and reused afterwards, and every icon lookup goes
' through it with the culture stored in Culture.
Imports System.Text
Imports Microsoft.VisualBasic.Compatibility.VB6
Imports Microsoft.VisualBasic.Compatibility.VB6.FixedLengthString

Module Module1

    Public Const CB_GETITEMHEIGHT As Short = 340
    Public Const SWP_NOMOVE As Short = 2
    Public Const SW_SHOWNORMAL As Short = 1

    Public g_lngSort As Integer
    Public g_lngSpace As Integer
    Public g_lngOwnerSpace As Integer

    ''' <summary>
    ''' Created once when the module is initialized, so every user of g_SJIS shares the same
    ''' Encoding instance.
    ''' </summary>
    Public g_SJIS As Encoding = Encoding.GetEncoding("Shift_JIS")

    Public g_typEntryArray() As ENTRY
    ''' <summary>
    ''' Declared with upper bound 1, so the array holds two DRAFT slots at indices 0 and 1; each
    ''' slot's inner arrays start as Nothing until assigned.
    ''' </summary>
    Public g_typDraftArray(1) As DRAFT

    Public g_typMalloc As MALLOC
    Public g_lngLoadCompleted As Integer
    Public g_strActionHeader As String
    Public g_strEntryAction As String

    Public g_bolPick As Boolean
    Public g_bolStop As Boolean

    Public Structure POINTAPI
        Dim X As Integer
        Dim Y As Integer
    End Structure

    Public Structure RECT
        Dim Left_Renamed As Integer
        Dim Top As Integer
        Dim Right_Renamed As Integer
        Dim Bottom As Integer
    End Structure

    ''' <summary>
    ''' Field order follows the Win32 WINDOWPLACEMENT layout, so reordering fields would change that
    ''' layout.
    ''' </summary>
    Public Structure WINDOWPLACEMENT
        Dim Length As Integer
        Dim flags As Integer
        Dim showCmd As Integer
        Dim ptMinPosition As POINTAPI
        Dim ptMaxPosition As POINTAPI
        Dim rcNormalPosition As RECT
    End Structure

    Public Structure MALLOC
        ''' <summary>
        ''' VBFixedArray only records the intended bound; the arrays stay Nothing in a new MALLOC
        ''' value until Initialize runs.
        ''' </summary>
        <VBFixedArray(1)> Dim bolOwner() As Boolean
        <VBFixedArray(1)> Dim bolResult() As Boolean
        Dim bolEntry As Boolean
        Dim bolHorse As Boolean
        ''' <summary>
        ''' ReDim gives each array two elements, indices 0 and 1, all False; calling it again
        ''' discards any values already set.
        ''' </summary>
        Public Sub Initialize()
            ReDim bolOwner(1)
            ReDim bolResult(1)
        End Sub
    End Structure

    Public Structure OWNER
        Dim strHorseName As String
        Dim strOwnerName As String
    End Structure

    Public Structure DRAFT
        Dim bolChecked As Boolean
        Dim strListPath As String
        Dim lngResultCounter As Integer
        Dim strResultText As String
        Dim lngOwnerNameMax As Integer
        Dim lngFatherNameMax As Integer

        Dim typOwnerArray() As OWNER
        Dim typResultArray() As RESULT
    End Structure

    Public Structure ENTRY
        Dim strDate As String
        Dim datDate As Date
        Dim lngHorseNumber As Integer
        Dim strAction As String
        ''' <summary>
        ''' Starts as Nothing for a new ENTRY, so code must allocate it before indexing.
        ''' </summary>
        Dim typHorseArray() As HORSE
    End Structure

    Public Structure HORSE
        Dim strHorseName As String
        Dim strStableName As String
        Dim strFatherName As String
        Dim strMotherName As String
    End Structure

    Public Structure RESULT
        Dim datDate As Date
        Dim strOwnerName As String
        Dim strHorseName As String
        Dim strFatherName As String
        Dim strMotherName As String
        Dim strStableName As String
    End Structure

End Module

Namespace My.Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "2.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
    Friend Module Resources
        
        Private resourceMan As Global.System.Resources.ResourceManager
        
        Private resourceCulture As Global.System.Globalization.CultureInfo
        
        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                ' The manager is built only when the field is still Nothing; later calls return
                ' the cached instance.
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("ErasePickUp.Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property
        
        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                ' Leaving this Nothing makes lookups fall back to the thread's current UI culture.
                resourceCulture = value
            End Set
        End Property
        
        Friend ReadOnly Property ErasePickUp() As System.Drawing.Icon
            Get
                ' If no resource named ErasePickUp exists, GetObject gives Nothing and CType
                ' passes Nothing through, so callers should expect a null icon.
                Dim obj As Object = ResourceManager.GetObject("ErasePickUp", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
    End Module
End Namespace
