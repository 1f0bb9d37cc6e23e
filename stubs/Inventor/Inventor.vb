' Stand-in for Inventor's API: only the members that the add-in uses, and a document made from
' a file on disk that a host can save. It renders nothing: SaveAs copies the document's file.

Public Interface ApplicationAddInServer
    Sub Activate(ByVal addInSiteObject As ApplicationAddInSite, ByVal firstTime As Boolean)
    Sub Deactivate()
    ReadOnly Property Automation() As Object
    Sub ExecuteCommand(ByVal commandID As Integer)
End Interface

Public Class ApplicationAddInSite
    Public Application As Application
End Class

Public Class Application
    Public ReadOnly ApplicationEvents As New ApplicationEvents
    Public SilentOperation As Boolean
End Class

Public Class ApplicationEvents
    Public Event OnSaveDocument(ByVal DocumentObject As _Document, ByVal BeforeOrAfter As EventTimingEnum, ByVal Context As NameValueMap, ByRef HandlingCode As HandlingCodeEnum)

    Friend Sub RaiseOnSaveDocument(ByVal DocumentObject As _Document, ByVal BeforeOrAfter As EventTimingEnum)
        RaiseEvent OnSaveDocument(DocumentObject, BeforeOrAfter, New NameValueMap, HandlingCodeEnum.kEventNotHandled)
    End Sub
End Class

Public Class _Document
    Public ReadOnly FullFileName As String
    Public ReadOnly DocumentType As DocumentTypeEnum = DocumentTypeEnum.kPartDocumentObject
    Private ReadOnly m_application As Application

    Public Sub New(ByVal application As Application, ByVal fileName As String)
        m_application = application
        FullFileName = fileName
        Select Case LCase(IO.Path.GetExtension(fileName))
            Case ".idw", ".dwg"
                DocumentType = DocumentTypeEnum.kDrawingDocumentObject
        End Select
    End Sub

    Public Sub Save()
        ' Raises both events but writes nothing, unlike Inventor's Save.
        m_application.ApplicationEvents.RaiseOnSaveDocument(Me, EventTimingEnum.kBefore)
        m_application.ApplicationEvents.RaiseOnSaveDocument(Me, EventTimingEnum.kAfter)
    End Sub

    Public Sub SaveAs(ByVal FileName As String, ByVal SaveCopyAs As Boolean)
        ' Ignores SaveCopyAs and copies the file as is; in Inventor, SaveAs with SaveCopyAs False
        ' makes the document refer to the new file.
        IO.File.Copy(FullFileName, FileName, True)
    End Sub
End Class

Public Enum EventTimingEnum
    kBefore
    kAfter
End Enum

Public Enum DocumentTypeEnum
    kPartDocumentObject
    kDrawingDocumentObject
End Enum

Public Enum HandlingCodeEnum
    kEventNotHandled
End Enum

Public Class NameValueMap
End Class
