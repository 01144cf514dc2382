' Declares a small hand-written slice of the Outlook COM object model under the global
' Microsoft.Office.Interop.Outlook namespace. The ComImport interfaces fix each member's dispatch
' id and IID. Application is the only class. Its CreateItem starts a fresh Outlook.Application
' through CreateObject on every call and forwards the OlItemType value to it.
Imports LORVAVEX.EVRERA
Imports System.Runtime.InteropServices


Namespace Global.Microsoft.Office.Interop.Outlook

    ''' <summary>
    ''' ComImport plus Guid marks an existing COM interface by its IID; each DispId is the number
    ''' members are dispatched by, so changing one reaches a different member.
    ''' </summary>
    <ComImportAttribute()>
    <GuidAttribute("00063001-0000-0000-C000-000000000046")>
    Public Interface _Application
        <DispIdAttribute(266)>
        Function CreateItem(<InAttribute> ItemType As OlItemType) As <MarshalAs(UnmanagedType.IDispatch)> Object

    End Interface


    <ComImportAttribute()>
    <GuidAttribute("00063034-0000-0000-C000-000000000046")>
    Public Interface _MailItem
        <DispIdAttribute(63509)>
        ReadOnly Property Attachments As <MarshalAs(UnmanagedType.[Interface])> Attachments

        <DispIdAttribute(55)>
        Property Subject As String

        <DispIdAttribute(3587)>
        Property CC As String

        <DispIdAttribute(62468)>
        Property HTMLBody As String

        <DispIdAttribute(3588)>
        Property [To] As String

        <DispIdAttribute(61557)>
        Sub Send()

    End Interface


    <ComImportAttribute()>
    <GuidAttribute("0006303C-0000-0000-C000-000000000046")>
    Public Interface Attachments
        Inherits System.Collections.IEnumerable
        ''' <summary>
        ''' Index and the Add arguments travel as VARIANTs (UnmanagedType.Struct); inheriting
        ''' IEnumerable lets For Each walk the collection.
        ''' </summary>
        <DispId(0)>
        Default ReadOnly Property Item(<InAttribute> <MarshalAs(UnmanagedType.[Struct])> Index As Object) As <MarshalAs(UnmanagedType.[Interface])> Attachment

        <DispId(101)>
        Function Add(<InAttribute> <MarshalAs(UnmanagedType.[Struct])> Source As Object, <InAttribute, OptionalAttribute> <MarshalAs(UnmanagedType.[Struct])> Type As Object, <InAttribute, OptionalAttribute> <MarshalAs(UnmanagedType.[Struct])> Position As Object, <InAttribute, OptionalAttribute> <MarshalAs(UnmanagedType.[Struct])> DisplayName As Object) As <MarshalAs(UnmanagedType.[Interface])> Attachment

    End Interface


    ''' <summary>
    ''' An attachment returned by Attachments.Item/Add.
    ''' </summary>
    Public Interface Attachment
    End Interface


    ''' <summary>
    ''' Plain creatable class: CreateItem goes to the object CreateObject("Outlook.Application") gives (Outlook's COM server, or a stand-in found by its ProgId where there is no COM).
    ''' </summary>
    Public Class Application
        Implements _Application

        Public Function CreateItem(ItemType As OlItemType) As Object Implements _Application.CreateItem
            ' The call on the Object from CreateObject is late-bound, so this compiles only with
            ' Option Strict Off; no instance is kept between calls.
            Return CreateObject("Outlook.Application").CreateItem(ItemType)
        End Function
    End Class


    ''' <summary>
    ''' Each member's number goes unchanged to CreateItem, so renumbering changes the item created;
    ''' 8 to 10 are not declared.
    ''' </summary>
    Public Enum OlItemType As Integer
        olMailItem = 0
        olAppointmentItem = 1
        olContactItem = 2
        olTaskItem = 3
        olJournalItem = 4
        olNoteItem = 5
        olPostItem = 6
        olDistributionListItem = 7
        olMobileItemSMS = 11
        olMobileItemMMS = 12
    End Enum
End Namespace


Namespace Components
    ''' <summary>
    ''' Callback type: any function taking one Integer and returning an Integer matches.
    ''' </summary>
    Public Delegate Function delegateGetIconIndexForRow(ByVal row As Integer) As Integer
End Namespace
