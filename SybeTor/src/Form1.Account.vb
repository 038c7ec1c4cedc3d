Imports DotRas
Imports System.Threading
Imports System.IO
Imports System.Net
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Security.Cryptography
Imports System.Collections.Generic
Imports System.Management

Namespace SybeTor
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Sets fonts and alignment to fit translated label text, one branch per UI culture. Each
    ''' branch exits after its changes, so at most one branch applies on a given call. Cultures not
    ''' listed keep the fonts and alignment the controls already have.
    ''' </summary>
    Public Sub check_currentculture()

        Dim ThisCulture As System.Globalization.CultureInfo
        ' The UI culture is the one ResourceManager uses to pick My.Resources strings, so these
        ' font changes follow the language the labels are actually shown in.
        ThisCulture = System.Globalization.CultureInfo.CurrentUICulture


        ' The comparisons use whole culture names, so only a neutral culture matches: "ar"
        ' matches, but a specific one such as "ar-SA" matches no branch and changes nothing.
        If ThisCulture.Name = "ar" Then

            lblusa.Font = New Font("Microsoft San Serif", 7, FontStyle.Regular)
            lblrandom.Font = New Font("Microsoft San Serif", 7, FontStyle.Regular)
            lbluk.Font = New Font("Microsoft San Serif", 7, FontStyle.Regular)
            lblnetherlands.Font = New Font("Microsoft San Serif", 7, FontStyle.Regular)
            lblitaly.Font = New Font("Microsoft San Serif", 7, FontStyle.Regular)
            lblaustralia.Font = New Font("Microsoft San Serif", 7, FontStyle.Regular)
            lblitaly.Font = New Font("Microsoft San Serif", 7, FontStyle.Regular)
            lblspain.Font = New Font("Microsoft San Serif", 7, FontStyle.Regular)
            lblfrance.Font = New Font("Microsoft San Serif", 7, FontStyle.Regular)
            lblindia.Font = New Font("Microsoft San Serif", 7, FontStyle.Regular)
            lblturkey.Font = New Font("Microsoft San Serif", 7, FontStyle.Regular)
            lblgermany.Font = New Font("Microsoft San Serif", 7, FontStyle.Regular)
            lblsingapore.Font = New Font("Microsoft San Serif", 7, FontStyle.Regular)
            lblhongkong.Font = New Font("Microsoft San Serif", 7, FontStyle.Regular)
            lblegypt.Font = New Font("Microsoft San Serif", 7, FontStyle.Regular)
            lblcanada.Font = New Font("Microsoft San Serif", 7, FontStyle.Regular)
            lblrussia.Font = New Font("Microsoft San Serif", 7, FontStyle.Regular)
            lblsweden.Font = New Font("Microsoft San Serif", 7, FontStyle.Regular)
            lblswiss.Font = New Font("Microsoft San Serif", 7, FontStyle.Regular)
            ' For this culture, and for "fa" below, the four title controls are right-aligned as
            ' well as the country labels getting a 7-point font.
            ClickOnFlag.TextAlign = ContentAlignment.MiddleRight
            WorldRandom.TextAlign = ContentAlignment.MiddleRight
            UnlimitedData.TextAlign = ContentAlignment.MiddleRight
            MainScreenTitle.TextAlign = ContentAlignment.MiddleRight

            Exit Sub
        End If

        ' Spanish shrinks only the UK label; every other control keeps its current font.
        If ThisCulture.Name = "es" Then

            lbluk.Font = New Font("Microsoft San Serif", 7, FontStyle.Regular)
            Exit Sub
        End If

        If ThisCulture.Name = "it" Then

            lbluk.Font = New Font("Microsoft San Serif", 7, FontStyle.Regular)
            lblnetherlands.Font = New Font("Microsoft San Serif", 8, FontStyle.Regular)
            Exit Sub
        End If


        ' Besides the Netherlands label, the expiry-date label gets a 10-point bold Arial font;
        ' "ro", "fr", "id" and "vi" also resize it, to 9 or 10 points.
        If ThisCulture.Name = "pl" Then

            lblnetherlands.Font = New Font("Microsoft San Serif", 8, FontStyle.Regular)
            lexpiringdate.Font = New Font("Arial", 10, FontStyle.Bold)
            Exit Sub
        End If

        If ThisCulture.Name = "ko" Then
            lblnetherlands.Font = New Font("Microsoft San Serif", 8, FontStyle.Regular)
            Exit Sub
        End If


        If ThisCulture.Name = "ro" Then
            lblnetherlands.Font = New Font("Microsoft San Serif", 8, FontStyle.Regular)
            lexpiringdate.Font = New Font("Arial", 9, FontStyle.Bold)
            ClickOnFlag.Font = New Font("Microsoft San Serif", 9, FontStyle.Bold)
            Exit Sub
        End If

        If ThisCulture.Name = "de" Then
            ClickOnFlag.Font = New Font("Microsoft San Serif", 9, FontStyle.Bold)
            Exit Sub
        End If

        If ThisCulture.Name = "zh" Then
            lblnetherlands.Font = New Font("Microsoft San Serif", 8, FontStyle.Regular)
            Exit Sub
        End If


        If ThisCulture.Name = "ja" Then

            lblsweden.Font = New Font("Microsoft San Serif", 7, FontStyle.Regular)
            Exit Sub
        End If


        ' Hungarian shrinks the same nineteen country labels as "ar" and "fa" but, unlike them,
        ' leaves the title alignment unchanged.
        If ThisCulture.Name = "hu" Then

            lblusa.Font = New Font("Microsoft San Serif", 7, FontStyle.Regular)
            lblrandom.Font = New Font("Microsoft San Serif", 7, FontStyle.Regular)
            lbluk.Font = New Font("Microsoft San Serif", 7, FontStyle.Regular)
            lblnetherlands.Font = New Font("Microsoft San Serif", 7, FontStyle.Regular)
            lblitaly.Font = New Font("Microsoft San Serif", 7, FontStyle.Regular)
            lblaustralia.Font = New Font("Microsoft San Serif", 7, FontStyle.Regular)
            lblitaly.Font = New Font("Microsoft San Serif", 7, FontStyle.Regular)
            lblspain.Font = New Font("Microsoft San Serif", 7, FontStyle.Regular)
            lblfrance.Font = New Font("Microsoft San Serif", 7, FontStyle.Regular)
            lblindia.Font = New Font("Microsoft San Serif", 7, FontStyle.Regular)
            lblturkey.Font = New Font("Microsoft San Serif", 7, FontStyle.Regular)
            lblgermany.Font = New Font("Microsoft San Serif", 7, FontStyle.Regular)
            lblsingapore.Font = New Font("Microsoft San Serif", 7, FontStyle.Regular)
            lblhongkong.Font = New Font("Microsoft San Serif", 7, FontStyle.Regular)
            lblegypt.Font = New Font("Microsoft San Serif", 7, FontStyle.Regular)
            lblcanada.Font = New Font("Microsoft San Serif", 7, FontStyle.Regular)
            lblrussia.Font = New Font("Microsoft San Serif", 7, FontStyle.Regular)
            lblsweden.Font = New Font("Microsoft San Serif", 7, FontStyle.Regular)
            lblswiss.Font = New Font("Microsoft San Serif", 7, FontStyle.Regular)
            Exit Sub
        End If


        If ThisCulture.Name = "fr" Then
            ClickOnFlag.Font = New Font("Microsoft San Serif", 9, FontStyle.Bold)
            lexpiringdate.Font = New Font("Arial", 10, FontStyle.Bold)
            UnlimitedData.Font = New Font("Microsoft San Serif", 19, FontStyle.Regular)
            lblnetherlands.Font = New Font("Microsoft San Serif", 8, FontStyle.Regular)
            Exit Sub
        End If


        ' Tamil changes only the four title controls, all to bold, at 8, 16, 15 and 14 points.
        If ThisCulture.Name = "ta" Then
            ClickOnFlag.Font = New Font("Microsoft San Serif", 8, FontStyle.Bold)
            MainScreenTitle.Font = New Font("Microsoft San Serif", 16, FontStyle.Bold)
            UnlimitedData.Font = New Font("Microsoft San Serif", 15, FontStyle.Bold)
            WorldRandom.Font = New Font("Microsoft San Serif", 14, FontStyle.Bold)
            Exit Sub
        End If


        ' Persian gets exactly the same changes as the "ar" branch: nineteen labels at 7 points
        ' and four right-aligned titles.
        If ThisCulture.Name = "fa" Then
            lblusa.Font = New Font("Microsoft San Serif", 7, FontStyle.Regular)
            lblrandom.Font = New Font("Microsoft San Serif", 7, FontStyle.Regular)
            lbluk.Font = New Font("Microsoft San Serif", 7, FontStyle.Regular)
            lblnetherlands.Font = New Font("Microsoft San Serif", 7, FontStyle.Regular)
            lblitaly.Font = New Font("Microsoft San Serif", 7, FontStyle.Regular)
            lblaustralia.Font = New Font("Microsoft San Serif", 7, FontStyle.Regular)
            lblitaly.Font = New Font("Microsoft San Serif", 7, FontStyle.Regular)
            lblspain.Font = New Font("Microsoft San Serif", 7, FontStyle.Regular)
            lblfrance.Font = New Font("Microsoft San Serif", 7, FontStyle.Regular)
            lblindia.Font = New Font("Microsoft San Serif", 7, FontStyle.Regular)
            lblturkey.Font = New Font("Microsoft San Serif", 7, FontStyle.Regular)
            lblgermany.Font = New Font("Microsoft San Serif", 7, FontStyle.Regular)
            lblsingapore.Font = New Font("Microsoft San Serif", 7, FontStyle.Regular)
            lblhongkong.Font = New Font("Microsoft San Serif", 7, FontStyle.Regular)
            lblegypt.Font = New Font("Microsoft San Serif", 7, FontStyle.Regular)
            lblcanada.Font = New Font("Microsoft San Serif", 7, FontStyle.Regular)
            lblrussia.Font = New Font("Microsoft San Serif", 7, FontStyle.Regular)
            lblsweden.Font = New Font("Microsoft San Serif", 7, FontStyle.Regular)
            lblswiss.Font = New Font("Microsoft San Serif", 7, FontStyle.Regular)
            ClickOnFlag.TextAlign = ContentAlignment.MiddleRight
            WorldRandom.TextAlign = ContentAlignment.MiddleRight
            UnlimitedData.TextAlign = ContentAlignment.MiddleRight
            MainScreenTitle.TextAlign = ContentAlignment.MiddleRight
            Exit Sub
        End If


        If ThisCulture.Name = "id" Then
            lexpiringdate.Font = New Font("Arial", 9, FontStyle.Bold)
            Exit Sub
        End If

        If ThisCulture.Name = "ru" Then
            lblswiss.Font = New Font("Microsoft San Serif", 7, FontStyle.Regular)
            ClickOnFlag.Font = New Font("Microsoft San Serif", 10, FontStyle.Regular)
            UnlimitedData.Font = New Font("Microsoft San Serif", 16, FontStyle.Regular)
            Exit Sub
        End If

        If ThisCulture.Name = "tr" Then
            lblnetherlands.Font = New Font("Microsoft San Serif", 8, FontStyle.Regular)
            WorldRandom.Font = New Font("Microsoft San Serif", 10, FontStyle.Regular)
            ClickOnFlag.Font = New Font("Microsoft San Serif", 10, FontStyle.Regular)
            Exit Sub
        End If

        If ThisCulture.Name = "nl" Then
            lblnetherlands.Font = New Font("Microsoft San Serif", 8, FontStyle.Regular)
            Exit Sub
        End If


        If ThisCulture.Name = "vi" Then
            ClickOnFlag.Font = New Font("Microsoft San Serif", 10, FontStyle.Regular)
            lblnetherlands.Font = New Font("Microsoft San Serif", 8, FontStyle.Regular)
            lexpiringdate.Font = New Font("Arial", 10, FontStyle.Bold)
            Exit Sub
        End If


    End Sub

    ''' <summary>
    ''' Compares today with the stored expiry date and only shows a message when the date has
    ''' passed; it neither returns a result nor stops anything, so callers go on as before.
    ''' </summary>
    Public Sub check_expiringdate()

        Dim currentdate As String
        Dim numericcurrentdate As String
        Dim numericexpiringdate As String

        ' The fixed "yyyy-MM-dd" format gives the same shape whatever the regional date settings,
        ' so the character positions read below are stable.
        currentdate = DateTime.Now.ToString("yyyy-MM-dd")

        ' The digits are pulled from positions 1-4, 6-7 and 9-10, dropping the dashes, so a
        ' "yyyy-MM-dd" value becomes an 8-digit "yyyyMMdd" string.
        numericcurrentdate = (Mid(currentdate, 1, 4) & Mid(currentdate, 6, 2) & Mid(currentdate, 9, 2))
        ' expiringDate must use the same "yyyy-MM-dd" layout; GetUserNamePassword fills it from
        ' characters 22 to 31 of the server reply.
        numericexpiringdate = (Mid(expiringDate, 1, 4) & Mid(expiringDate, 6, 2) & Mid(expiringDate, 9, 2))

        ' This is a string comparison, which for two 8-digit strings gives the same order as the
        ' dates, so expiry is reported from the day after the expiry date. If expiringDate is
        ' empty, Mid yields "" and any current date compares greater, so the message shows.
        If numericcurrentdate > numericexpiringdate Then MsgBox(My.Resources.SubscriptionExpired)

    End Sub
    ''' <summary>
    ''' Returns 0 when subscriptiontype is exactly "ELIT" and 1 otherwise, after telling the user
    ''' the subscription level is too low. subscriptiontype comes from characters 33 to 36 of the
    ''' server reply read in GetUserNamePassword.
    ''' </summary>
    Public Function check_elite() As Integer


        If subscriptiontype = "ELIT" Then Return 0

        MsgBox(My.Resources.NeedEliteToConnect + Chr(13) + My.Resources.ImmediateActivation, , My.Resources.NotAllowed)
        Return 1

    End Function


    ''' <summary>
    ''' Builds or rebuilds a VPN entry named serverdescription in the all-users phone book, which is
    ''' where DialVpn later looks it up by that same name. Returns 0 when every step succeeded and 1
    ''' when any raised an error.
    ''' </summary>
    Public Function addVpnConfiguration(ByVal serverdescription As String, ByVal servername As String) As Integer

        Dim ipaddress As String
        Dim entry As RasEntry
        Dim vpnDevice As RasDevice
        Dim options As RasEntryOptions
        Dim removestatus As Boolean

        ' The address is resolved before error trapping starts. If every lookup in
        ' getipaddressbyname fails, it returns servername itself, and the entry then points at the
        ' host name.
        ipaddress = getipaddressbyname(servername)

        ' From here on, a failing step does not stop the later ones; the error is only checked
        ' once, after the key is set.
        On Error Resume Next

        ' Open the phone book file in write mode
        AllUsersPhoneBook.Open(True)

        ' An entry already holding this name is removed first, so the new entry below replaces it
        ' rather than sitting beside it.
        If AllUsersPhoneBook.Entries.Contains(serverdescription) = True Then

            removestatus = AllUsersPhoneBook.Entries.Remove(serverdescription)
            ' Blocks the calling thread for half a second before the replacement entry is built.
            Thread.Sleep(500)
        End If

        ' Retrieve the installed VPN device
        vpnDevice = RasDevice.GetDeviceByName("(PPTP)", RasDeviceType.Vpn)

        ' Create a new RasEntry object for a VPN connection
        entry = RasEntry.CreateVpnEntry(serverdescription, ipaddress, RasVpnStrategy.L2tpFirst, vpnDevice)

        ' L2TP is tried first and a pre-shared key is used. RemoteDefaultGateway sends all traffic
        ' through the tunnel once it is connected.
        options = New RasEntryOptions()
        options.PreviewDomain = False
        options.UsePreSharedKey = True
        options.ShowDialingProgress = True
        options.RemoteDefaultGateway = True
        options.DoNotNegotiateMultilink = True

        ' The options are set before the entry is added, so they are saved with it.
        entry.Options = options

        ' Add the new entry
        AllUsersPhoneBook.Entries.Add(entry)

        ' Set the pre-shared key
        entry.UpdateCredentials(RasPreSharedKey.Client, "<pre-shared-key>")

        ' A step that failed above is reported, before On Error GoTo 0 clears it.
        If Err.Number <> 0 Then Return 1
        On Error GoTo 0
        ' Reached only when no step above raised an error.
        Return 0


    End Function


    'Windows 7 -Vista Creates user and adds a vpn connection.

    Public Function GetUserNamePassword() As Integer

        ' Fetches the account fields from up to three endpoints in turn: garrofenurl, then a fixed
        ' HTTPS host, then a fixed IP address. A later endpoint is tried only when the one before
        ' it throws. A reply that arrives but is too short throws nothing, so it stops the chain
        ' and leaves the fields as they were.
        Dim client As System.Net.WebClient = New WebClient()
        Dim status As Integer
        Dim hash As String
        Dim input As String
        Dim md5Hash As MD5 = MD5.Create()

        input = "<shared-secret>"
        ' The MD5 hex of a fixed input is sent as the pwd parameter, so it is identical on every
        ' call and every machine.
        hash = GetMd5Hash(md5Hash, input)

        ' The values are joined into the query without URL encoding.
        Dim HTMLfeed As String = garrofenurl + "/sybetor_addfreetrial_windows2.php?macaddress=" + macAdd + "&pwd=" + hash
        Dim stream As System.IO.Stream
        Dim reader As System.IO.StreamReader
        Dim webText As String
        status = 0

        client.Headers.Add("user-agent", "Mozilla/4.0 (compatible; MSIE 6.0; Windows NT 5.2; .NET CLR 1.0.3705;)")


        Try

            stream = client.OpenRead(HTMLfeed)

            reader = New System.IO.StreamReader(stream)
            webText = reader.ReadToEnd()
            stream.Close()
            reader.Close()

            ' Fixed layout, 1-based: character 1 is skipped, 2-11 are the 10-character userName,
            ' 13-20 the 8-character passWord, 22-31 the 10-character expiry date, 33-36 the
            ' subscription type. A reply of exactly 31 or 32 characters passes this check, but Mid
            ' then returns "" for the subscription type.
            If webText.Length >= 31 Then

                userName = Mid(webText, 2, 10)
                passWord = Mid(webText, 13, 8)
                expiringDate = Mid(webText, 22, 10)

                subscriptiontype = Mid(webText, 33, 4)
            End If


        Catch ex As Exception

            ' A status of 1 marks that the first endpoint failed and the second should be tried.
            status = 1

        End Try

        ' The same request goes to the second endpoint, with an identical reply layout and length
        ' check.
        If status = 1 Then

            HTMLfeed = "https://www.vpnprovider.example:8443" + "/sybetor_addfreetrial_windows2.php?macaddress=" + macAdd + "&pwd=" + hash
            client.Headers.Add("user-agent", "Mozilla/4.0 (compatible; MSIE 6.0; Windows NT 5.2; .NET CLR 1.0.3705;)")


            Try

                stream = client.OpenRead(HTMLfeed)

                reader = New System.IO.StreamReader(stream)
                webText = reader.ReadToEnd()
                stream.Close()
                reader.Close()

                If webText.Length >= 31 Then

                    userName = Mid(webText, 2, 10)
                    passWord = Mid(webText, 13, 8)
                    expiringDate = Mid(webText, 22, 10)

                    subscriptiontype = Mid(webText, 33, 4)
                End If


            Catch ex As Exception

                ' A status of 2 marks that both earlier endpoints failed.
                status = 2
            End Try
        End If

        If status = 2 Then

            HTMLfeed = "http://203.0.113.35/sybetor_addfreetrial_windows2.php?macaddress=" + macAdd + "&pwd=" + hash
            client.Headers.Add("user-agent", "Mozilla/4.0 (compatible; MSIE 6.0; Windows NT 5.2; .NET CLR 1.0.3705;)")


            Try

                stream = client.OpenRead(HTMLfeed)

                reader = New System.IO.StreamReader(stream)
                webText = reader.ReadToEnd()
                stream.Close()
                reader.Close()

                If webText.Length >= 31 Then

                    userName = Mid(webText, 2, 10)
                    passWord = Mid(webText, 13, 8)
                    expiringDate = Mid(webText, 22, 10)

                    subscriptiontype = Mid(webText, 33, 4)
                End If


            Catch ex As Exception

                ' The failing URL is added to the message so the user can see which address was
                ' unreachable.
                MsgBox(My.Resources.InternetConnectionError & HTMLfeed)

                ' Application.Exit asks the message loops to close and then returns, so execution
                ' still reaches Return 0.
                System.Windows.Forms.Application.Exit()
            End Try

        End If


        ' The result is 0 on every path, so callers cannot tell from it whether the account fields
        ' were filled.
        Return 0

    End Function


    ''' <summary>
    ''' Returns an identifier that stays the same between runs. A value cached in My.Settings is
    ''' returned directly; otherwise the first IP-enabled adapter's address is read through WMI and
    ''' saved. If no adapter matches, a generated "AUTOGEN-" value is saved and used.
    ''' </summary>
    Public Function GetMACAddress() As String
        Dim physicalAddress As String
        Dim mc As New ManagementClass("Win32_NetworkAdapterConfiguration")
        Dim moc As ManagementObjectCollection = mc.GetInstances()

        physicalAddress = String.Empty
        physicalAddress = My.Settings.macAddress

        ' Verify the setting's value.
        If (physicalAddress.Equals("")) Then

            For Each mo As ManagementObject In moc
                If (physicalAddress.Equals(String.Empty)) Then
                    If CBool(mo("IPEnabled")) Then
                        ' WMI returns the address as colon-separated hex pairs, and it is stored
                        ' in that form.
                        physicalAddress = mo("MacAddress").ToString()
                        ' Each adapter object visited is disposed, whether it matched or not.
                        mo.Dispose()
                        Exit For
                    End If
                    mo.Dispose()
                End If

            Next

            ' Only a found address is saved; an empty result falls through to the generated value
            ' below.
            If physicalAddress.Length > 0 Then
                My.Settings.macAddress = physicalAddress
                My.Settings.Save()
            End If

        Else
            ' A cached value skips the adapter scan, so the identifier stays fixed even when the
            ' adapters change.
            Return physicalAddress
        End If

        If physicalAddress.Equals("") Then
            Dim newMacAddress As String
            newMacAddress = generate_macaddress()
            ' The generated value is saved as well, so later runs reuse it instead of generating a
            ' new one.
            My.Settings.macAddress = newMacAddress
            My.Settings.Save()
            physicalAddress = newMacAddress

        End If

        Return physicalAddress
    End Function 'GetMACAddress

    ''' <summary>
    ''' Shared and without form state: hashes the UTF-8 bytes of input and returns the 16 digest
    ''' bytes as 32 lowercase hex characters.
    ''' </summary>
    Public Shared Function GetMd5Hash(md5Hash As MD5, input As String) As String

        ' Convert the input string to a byte array and compute the hash.
        Dim data As Byte() = md5Hash.ComputeHash(Encoding.UTF8.GetBytes(input))

        ' Create a new Stringbuilder to collect the bytes
        ' and create a string.
        Dim sBuilder As New StringBuilder()

        ' Loop through each byte of the hashed data 
        ' and format each one as a hexadecimal string.
        Dim i As Integer
        For i = 0 To data.Length - 1
            ' "x2" gives two lowercase digits per byte with a leading zero, e.g. a byte of 10
            ' becomes "0a" and not "a".
            sBuilder.Append(data(i).ToString("x2"))
        Next i

        ' Return the hexadecimal string.
        Return sBuilder.ToString()
    End Function 'GetMd5Hash
    ''' <summary>
    ''' Undoes highlight_server by setting all nineteen labels it can turn green back to black.
    ''' disconnectVpn calls it after the hang-up; the IP menu item's flag image and visibility are
    ''' not reset here.
    ''' </summary>
    Private Sub clear_server_highlight()
        lblrandom.ForeColor = Color.Black
        lblusa.ForeColor = Color.Black
        lblcanada.ForeColor = Color.Black
        lblaustralia.ForeColor = Color.Black
        lblfrance.ForeColor = Color.Black
        lblgermany.ForeColor = Color.Black
        lblsweden.ForeColor = Color.Black
        lblnetherlands.ForeColor = Color.Black
        lblswiss.ForeColor = Color.Black
        lblitaly.ForeColor = Color.Black
        lblindia.ForeColor = Color.Black
        lblsingapore.ForeColor = Color.Black
        lblrussia.ForeColor = Color.Black
        lblegypt.ForeColor = Color.Black
        lblturkey.ForeColor = Color.Black
        lblspain.ForeColor = Color.Black
        lblhongkong.ForeColor = Color.Black
        lbluk.ForeColor = Color.Black
        lbljapan.ForeColor = Color.Black
    End Sub


End Class
End Namespace
