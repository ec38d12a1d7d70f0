' Stand-in for the Portal Server's single sign-on service (Microsoft.SharePoint.Portal.SingleSignon):
' its settings and application definitions, read from the farm file:
'   <Portal>
'     <SingleSignOn Configured Server Database SecretServer TicketTimeoutMin PurgeAuditDays
'                   AdminGroup ApplicationManagerGroup>
'       <Application Name FriendlyName Type="Group|Individual" Contact>
'         <Field Name Mask/>
'       </Application>
'     </SingleSignOn>
'   </Portal>
' Without the element, or with Configured="false", single sign-on is not configured and reading its
' settings or applications fails.
Imports Microsoft.SharePoint.Stub
Imports Microsoft.SharePoint.Stub.FarmXml

Namespace Microsoft.SharePoint.Portal.SingleSignon

    Public NotInheritable Class Configuration
        Private Sub New()
        End Sub

        Friend Shared Function Settings() As XElement
            Dim e As XElement = PortalElement().Element("SingleSignOn")
            If e Is Nothing OrElse Not AttrBool(e, "Configured", True) Then
                Throw New InvalidOperationException("Single sign-on is not configured on this farm.")
            End If
            Return e
        End Function

        Public Shared ReadOnly Property IsSSOConfigured As Boolean
            Get
                Dim e As XElement = PortalElement().Element("SingleSignOn")
                Return e IsNot Nothing AndAlso AttrBool(e, "Configured", True)
            End Get
        End Property

        Public Shared ReadOnly Property TicketTimeoutMin As Integer
            Get
                Return AttrInt(Settings(), "TicketTimeoutMin", 2)
            End Get
        End Property

        Public Shared ReadOnly Property PurgeAuditDays As Integer
            Get
                Return AttrInt(Settings(), "PurgeAuditDays", 10)
            End Get
        End Property

        ' The database server of the single sign-on database.
        Public Shared ReadOnly Property SQLServer As String
            Get
                Return Attr(Settings(), "Server")
            End Get
        End Property

        Public Shared ReadOnly Property SecretServer As String
            Get
                Return Attr(Settings(), "SecretServer")
            End Get
        End Property

        Public Shared ReadOnly Property AdminGroup As String
            Get
                Return Attr(Settings(), "AdminGroup")
            End Get
        End Property

        Public Shared ReadOnly Property ApplicationManagerGroup As String
            Get
                Return Attr(Settings(), "ApplicationManagerGroup")
            End Get
        End Property
    End Class

    ' The application definitions.
    Public NotInheritable Class Application
        Private Sub New()
        End Sub

        Public Enum ApplicationType
            Individual = 0
            Group = 1
        End Enum

        Public Class ApplicationCollection
            Inherits FarmEnumerable(Of ApplicationInfo)

            Public Sub New()
                MyBase.New(Configuration.Settings().Elements("Application").Select(Function(x) New ApplicationInfo(x)).ToList())
            End Sub
        End Class

        Public Class ApplicationInfo
            Private ReadOnly E As XElement

            Friend Sub New(ByVal e As XElement)
                Me.E = e
            End Sub

            Public ReadOnly Property ApplicationName As String
                Get
                    Return Attr(E, "Name")
                End Get
            End Property

            Public ReadOnly Property ApplicationFriendlyName As String
                Get
                    Return Attr(E, "FriendlyName", ApplicationName)
                End Get
            End Property

            Public ReadOnly Property Type As ApplicationType
                Get
                    Return AttrEnum(Of ApplicationType)(E, "Type", "Individual")
                End Get
            End Property

            Public ReadOnly Property ContactName As String
                Get
                    Return Attr(E, "Contact")
                End Get
            End Property
        End Class

        ' The logon fields of one application, in order.
        Public Class ApplicationFieldCollection
            Inherits FarmEnumerable(Of ApplicationField)

            Public Sub New(ByVal applicationName As String)
                MyBase.New(FieldsOf(applicationName))
            End Sub

            Private Shared Function FieldsOf(ByVal applicationName As String) As List(Of ApplicationField)
                Dim app As XElement = ElementWith(Configuration.Settings(), "Application", "Name", applicationName)
                If app Is Nothing Then Throw New ArgumentException("The application definition '" & applicationName & "' does not exist.", "applicationName")
                Return app.Elements("Field").Select(Function(x) New ApplicationField(x)).ToList()
            End Function
        End Class

        Public Class ApplicationField
            Private ReadOnly E As XElement

            Friend Sub New(ByVal e As XElement)
                Me.E = e
            End Sub

            Public ReadOnly Property Field As String
                Get
                    Return Attr(E, "Name")
                End Get
            End Property

            Public ReadOnly Property Mask As Boolean
                Get
                    Return AttrBool(E, "Mask")
                End Get
            End Property
        End Class
    End Class

End Namespace
