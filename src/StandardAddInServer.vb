Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports Inventor

''' <summary>
''' COM registers the add-in under this GUID and ProgId. Changing either makes it a different
''' add-in.
''' </summary>
<GuidAttribute("4334d879-7fc8-409d-8fce-4f4a030bc245"), ProgIdAttribute("AlsPDFSpeichern.StandardAddInServer")> Public Class StandardAddInServer
    Implements Inventor.ApplicationAddInServer

    ' Inventor application object.
    Private m_inventorApplication As Inventor.Application

    ' Events objects.
    Private WithEvents m_appEvents As Inventor.ApplicationEvents
#Region "ApplicationAddInServer Members"

    Public Sub Activate(ByVal addInSiteObject As Inventor.ApplicationAddInSite, ByVal firstTime As Boolean) Implements Inventor.ApplicationAddInServer.Activate
        ' This method is called by Inventor when it loads the AddIn.
        ' The AddInSiteObject provides access to the Inventor Application object.
        ' The FirstTime flag indicates if the AddIn is loaded for the first time.

        ' Initialize AddIn members.
        m_inventorApplication = addInSiteObject.Application
        ' Assigning the WithEvents field connects the Handles handler below. Before this,
        ' saves raise no calls here.
        m_appEvents = m_inventorApplication.ApplicationEvents
    End Sub

    Public Sub Deactivate() Implements Inventor.ApplicationAddInServer.Deactivate
        ' This method is called by Inventor when the AddIn is unloaded.
        ' The AddIn will be unloaded either manually by the user or
        ' when the Inventor session is terminated.


        System.Runtime.InteropServices.Marshal.ReleaseComObject(m_inventorApplication)
        m_inventorApplication = Nothing

        System.Runtime.InteropServices.Marshal.ReleaseComObject(m_appEvents)
        m_appEvents = Nothing

        ' Note:for the .Net languages implicit runtime-callable wrapper cleanup is done for us.
        ' However we should set to Nothing in order to ensure
        ' the finalizer frees the underlying unmanaged object in a timely manner.
        GC.WaitForPendingFinalizers()
        GC.Collect()
    End Sub

    Public ReadOnly Property Automation() As Object Implements Inventor.ApplicationAddInServer.Automation
        ' This property is provided to allow the AddIn to expose an API
        ' of its own to other programs. Typically, this  would be done by
        ' implementing the AddIn's API interface in a class and returning
        ' that class object through this property.

        Get
            Return Nothing
        End Get
    End Property

    Public Sub ExecuteCommand(ByVal commandID As Integer) Implements Inventor.ApplicationAddInServer.ExecuteCommand
        ' Note:this method is now obsolete, you should use the 
        ' ControlDefinition functionality for implementing commands.
    End Sub

#End Region

    Private Sub m_appEvents_OnSaveDocument(ByVal DocumentObject As _Document, ByVal BeforeOrAfter As EventTimingEnum, ByVal Context As NameValueMap, ByRef HandlingCode As HandlingCodeEnum) Handles m_appEvents.OnSaveDocument
        MsgBox("Test")
        ' OnSaveDocument fires both before and after the save, so the message above appears
        ' twice per save. The PDF is written only once the drawing file is on disk.
        If BeforeOrAfter = EventTimingEnum.kAfter Then
            MsgBox("Test2")
            If DocumentObject.DocumentType = DocumentTypeEnum.kDrawingDocumentObject Then
                Dim bOldSilentOperation As Boolean
                Dim sPDFFullname As String
                sPDFFullname = DocumentObject.FullFileName
                ' This drops the last four characters, so the extension must be a dot plus
                ' three letters, e.g. "C:\Plans\A1.idw" becomes "C:\Plans\A1".
                sPDFFullname = Left(sPDFFullname, Len(sPDFFullname) - 4) 'Kürzen um ".idw"

                ' Dialogs stay suppressed during the export, then the earlier setting is
                ' restored so other code sees it unchanged.
                bOldSilentOperation = m_inventorApplication.SilentOperation
                m_inventorApplication.SilentOperation = True

                Try
                    ' Passing True saves a copy, so the open drawing keeps its own file name. The
                    ' ".pdf" extension selects the PDF output.
                    DocumentObject.SaveAs(sPDFFullname & ".pdf", True)
                Finally
                    m_inventorApplication.SilentOperation = bOldSilentOperation
                End Try
            End If
        End If
    End Sub
End Class
