' Wraps Redemption and Outlook object-model calls that read SMTP addresses, raw MAPI properties
' and folder or store traits. Failures are logged through gobjLogger and turned into fallback
' values ("???", an empty string, Nothing or False) rather than exceptions. LogOnSession creates
' an RDOSession and logs it on. Sessions opened with startNewSession are kept in a list guarded by
' m_lock, and LogOffSession logs off only the sessions in that list. GetSMTPAddressFromRecipient
' pairs the two calls: it uses the default arguments, so its session is not tracked, and the
' logoff in its Finally only clears the reference.
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Interop.Outlook
Imports Redemption

Namespace RenreDex
Module OutlookUtilities
    ''' <summary>
    ''' Holds only the sessions opened with startNewSession; m_lock serialises every access to it.
    ''' </summary>
    Private m_sessions As New List(Of Redemption.RDOSession)
    Private m_lock As New Object
    ''' <summary>
    ''' These bounds are exposed and replaceable through the two properties below.
    ''' </summary>
    Private m_dateTimeMinValue As DateTime = New DateTime(1601, 4, 1, 0, 0, 0)
    Private m_dateTimeMaxValue As DateTime = New DateTime(4501, 1, 1, 0, 0, 0)

    Public Property DateTimeMinValue() As DateTime
        Get
            Return m_dateTimeMinValue
        End Get
        Set(value As DateTime)
            m_dateTimeMinValue = value
        End Set
    End Property

    Public Property DateTimeMaxValue() As DateTime
        Get
            Return m_dateTimeMaxValue
        End Get
        Set(value As DateTime)
            m_dateTimeMaxValue = value
        End Set
    End Property

    ''' <summary>
    ''' Index is passed straight to Recipients.Item. The method returns "???" when logon yields no
    ''' session or any lookup throws.
    ''' </summary>
    Public Function GetSMTPAddressFromRecipient(ByRef olMailItem As MailItem, ByVal Index As Integer) As String
        Dim strSMTPaddress As String = "???"
        Dim objSession As Redemption.RDOSession = Nothing
        Dim objRDOMail As Redemption.RDOMail = Nothing
        Dim objRDORecipient As Redemption.RDORecipient = Nothing

        Try
            objSession = LogOnSession()
            If Not objSession Is Nothing Then
                objRDOMail = objSession.GetRDOObjectFromOutlookObject(olMailItem)
                objRDORecipient = objRDOMail.Recipients.Item(Index)
                strSMTPaddress = objRDORecipient.AddressEntry.SMTPAddress
            End If
            Return strSMTPaddress

        Catch ex As System.Exception
            gobjLogger.[Error]("! GetSMTPAddressFromRecipient: ", ex)
            Return strSMTPaddress
        Finally
            LogOffSession(objSession)
            objRDOMail = Nothing
            objRDORecipient = Nothing
        End Try
    End Function
    ''' <summary>
    ''' An address beginning with "/o" (any case) is not treated as SMTP. In that case the two
    ''' property tags are read in order, stopping at the first value that contains "@". If neither
    ''' contains "@", the last value read stands, or the original address if both reads threw.
    ''' </summary>
    Public Function GetSenderSMTPAddress(ByRef recipient As Recipient, ByRef mailItem As MailItem) As String

        Dim senderSMTPAddress As String = String.Empty

        Dim possibleProps As ArrayList = New ArrayList()
        possibleProps.Add("0x5D01001F")
        possibleProps.Add("0x5D0A001F")

        Dim propName As String = String.Empty
        Dim propertyAccessor As PropertyAccessor = Nothing

        Try
            senderSMTPAddress = recipient.Address

            If senderSMTPAddress.ToLower().StartsWith("/o") Then
                propertyAccessor = mailItem.PropertyAccessor

                For i As Integer = 0 To possibleProps.Count - 1
                    Try
                        propName = "http://schemas.microsoft.com/mapi/proptag/" & possibleProps(i)
                        ' A failed read is ignored so that the next tag is still tried.
                        senderSMTPAddress = propertyAccessor.GetProperty(propName)
                    Catch ex As System.Exception
                        ' -- Do nothing
                    End Try

                    If senderSMTPAddress.Contains("@") Then
                        Exit For
                    End If
                Next
            End If

            ' A null or empty result is reported with the same "???" used for failures.
            If String.IsNullOrEmpty(senderSMTPAddress) OrElse senderSMTPAddress = "" Then
                senderSMTPAddress = "???"
            End If

            Return senderSMTPAddress

        Catch e As System.Exception
            gobjLogger.[Error]("! GetSenderSMTPAddress: ", e)
            Return "???"
        End Try
    End Function

    ''' <summary>
    ''' The tag is appended to the proptag schema URL, so tag T is read as ".../proptag/T". The
    ''' object is late bound, so a missing PropertyAccessor member is caught and an empty string is
    ''' returned.
    ''' </summary>
    Public Function GetValueViaPropertyAccessor(ByRef outlookObject As Object, propTag As String) As String
        Dim propName As String = String.Empty
        Dim propValue As String = String.Empty
        Dim propertyAccessor As PropertyAccessor = Nothing

        Try
            Try
                propertyAccessor = outlookObject.PropertyAccessor
            Catch ex As System.Exception
                gobjLogger.[Error]("! GetValueViaPropertyAccessor/Error accessing PropertyAccessor: ", ex)
                Return propValue
            End Try

            propName = "http://schemas.microsoft.com/mapi/proptag/" & propTag
            propValue = propertyAccessor.GetProperty(propName)

            Return propValue
        Catch e As System.Exception
            gobjLogger.[Error]("! GetValueViaPropertyAccessor/Main: ", e)
            Return propValue
        Finally
            propertyAccessor = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Returns the logged-on session, or Nothing after logging any error. The password is written
    ''' to the log only as "***".
    ''' </summary>
    Public Function LogOnSession(Optional ByVal profileName As String = "", Optional ByVal password As String = "", Optional ByVal startNewSession As Boolean = False, Optional ByVal showDialog As Boolean = False) As RDOSession
        Dim currentSession As Redemption.RDOSession = Nothing
        Dim testProperty As String = String.Empty

        Try
            Try
                gobjLogger.Debug("LogOnSession/Start...")
                gobjLogger.Debug("LogOnSession/Profile: " & profileName & "")
                gobjLogger.Debug("LogOnSession/PW: " & If(String.IsNullOrEmpty(password), "", "***"))
                gobjLogger.Debug("LogOnSession/NewSession: " & startNewSession.ToString())
                gobjLogger.Debug("LogOnSession/ShowDialog: " & showDialog.ToString())
            Catch
            End Try

            gobjLogger.Debug("LogOnSession/new_RDOSession...")
            currentSession = RedemptionLoader.new_RDOSession()

            gobjLogger.Debug("LogOnSession/Logon...")
            currentSession.Logon(profileName, password, showDialog, startNewSession, Missing.Value, False)

            gobjLogger.Debug("LogOnSession/Looping...")
            ' Each store's EntryID is read, and errors are swallowed per store so that one failing
            ' store does not fail the logon.
            For Each rdoStore As Redemption.RDOStore In currentSession.Stores
                Try
                    testProperty = rdoStore.EntryID
                Catch
                    ' -- Do nothing --
                End Try
            Next

            ' Only sessions opened with startNewSession are recorded, which makes them eligible
            ' for LogOffSession.
            If startNewSession Then
                SyncLock (m_lock)
                    m_sessions.Add(currentSession)
                End SyncLock
            End If

            gobjLogger.Info("LogOnSession/Success...")
            Return currentSession

        Catch e As System.Exception
            gobjLogger.[Error](e)
            Return Nothing
        Finally
            gobjLogger.Info("LogOnSession/Done...")
        End Try
    End Function
    ''' <summary>
    ''' Nothing counts as success (True). An untracked session returns False without calling Logoff.
    ''' Because the parameter is ByRef, the caller's variable is set to Nothing in Finally on every
    ''' path.
    ''' </summary>
    Public Function LogOffSession(ByRef currentSession As RDOSession) As Boolean
        Try
            If currentSession Is Nothing Then Return True
            SyncLock (m_lock)
                If Not m_sessions.Contains(currentSession) Then Return False
            End SyncLock

            ' Logoff runs outside the lock, so it does not block other threads that use the list.
            currentSession.Logoff()

            SyncLock (m_lock)
                m_sessions.Remove(currentSession)
            End SyncLock

            Return True
        Catch e As System.Exception
            gobjLogger.[Error](e)
            Return False
        Finally
            currentSession = Nothing
        End Try
    End Function

    ''' <summary>
    ''' A DBNull property value or True means hidden. Any error, including a missing property, gives
    ''' False.
    ''' </summary>
    Public Function IsFolderHidden(ByRef folderToCheck As RDOFolder2) As Boolean
        Dim result As Object = Nothing
        Try
            result = folderToCheck.Fields("http://schemas.microsoft.com/mapi/proptag/0x10F4000B")
            If IsDBNull(result) OrElse result = True Then
                Return True
            End If
            Return False

        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The folder is a room if its name equals the name of any entry in the rooms list of gobjRDO's
    ''' address book. Any error gives False.
    ''' </summary>
    Public Function IsFolderRoom(ByRef folderToCheck As RDOFolder2) As Boolean
        Dim rdoAddressList As RDOAddressList = Nothing

        Try
            rdoAddressList = gobjRDO.AddressBook.AllRooms
            For Each rdoEntry As RDOAddressEntry In rdoAddressList.AddressEntries
                If rdoEntry.Name = folderToCheck.Name Then
                    Return True
                End If
            Next
            Return False

        Catch
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Works like IsFolderRoom, but uses the store's own session instead of gobjRDO.
    ''' </summary>
    Public Function IsStoreRoom(ByRef storeToCheck As RDOStore) As Boolean
        Dim rdoAddressList As RDOAddressList = Nothing

        Try
            rdoAddressList = storeToCheck.Session.AddressBook.AllRooms
            For Each rdoEntry As RDOAddressEntry In rdoAddressList.AddressEntries
                If rdoEntry.Name = storeToCheck.Name Then
                    Return True
                End If
            Next
            Return False

        Catch
            Return False
        End Try
    End Function

    End Module
End Namespace
