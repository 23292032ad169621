Imports System.IO

''' <summary>
''' A small csvde dump made for the tests: the domainDNS row with its policies, seven users
''' (active, disabled, locked, never logged on, a service account, an admin, and one whose cn differs
''' from its DN), four groups, two computers, an OU linked to its GPO, a trusted domain and one
''' too-short line. The expected figures in the tests are worked out by hand from these rows.
''' </summary>
Friend Module SampleDump

    ''' <summary>
    ''' Column order of the dump's header line; Fields looks every name up here, so each row built
    ''' by it has exactly Header.Length fields.
    ''' </summary>
    Friend ReadOnly Header As String() = Split("DN,objectClass,cn,distinguishedName,name,displayName,givenName,sn,description," &
        "whenCreated,whenChanged,userAccountControl,badPwdCount,pwdLastSet,lastLogonTimestamp,accountExpires,objectSid," &
        "adminCount,memberOf,member,groupType,gPLink,flatName,operatingSystem,operatingSystemVersion,isCriticalSystemObject," &
        "minPwdLength,pwdHistoryLength,maxPwdAge,minPwdAge,pwdProperties,lockoutDuration,lockoutThreshold,lockOutObservationWindow", ",")

    ''' <summary>
    ''' The largest Int64 value, written as accountExpires for every user and computer row.
    ''' </summary>
    Private Const Never As String = "9223372036854775807"
    ''' <summary>
    ''' Appears both in the Staff OU's gPLink and in the groupPolicyContainer's DN, which ties the
    ''' two rows together.
    ''' </summary>
    Friend Const GpoGuid As String = "31B2F340-016D-11D2-945F-00C04FB984F9"

    ''' <summary>The fields of one object in header order; the arguments are name, value pairs.</summary>
    Friend Function Fields(ByVal ParamArray nameValues() As String) As String()
        ' One empty string per column, so any attribute not named in the pairs stays empty.
        Dim values As String() = Enumerable.Repeat("", Header.Length).ToArray()
        For i As Integer = 0 To nameValues.Length - 1 Step 2
            ' A later pair for the same name overwrites an earlier one: User's defaults are
            ' followed by more, so Locked User's badPwdCount becomes 5 and u1042's cn becomes
            ' ksmith. A name missing from Header gives index -1, which throws.
            values(Array.IndexOf(Header, nameValues(i))) = nameValues(i + 1)
        Next
        Return values
    End Function

    Private Function Line(ByVal ParamArray nameValues() As String) As String
        ' A value holding a comma is wrapped in double quotes, so DNs, the semicolon-joined member
        ' lists and the description "Sales, north" each stay one field.
        Return String.Join(",", Fields(nameValues).Select(Function(v) If(v.Contains(","), """" & v & """", v)))
    End Function

    ''' <summary>A FILETIME as csvde writes it: 100-ns ticks since 1601-01-01.</summary>
    Friend Function Ticks(ByVal day As Date) As String
        ' TimeSpan ticks are already 100-ns units, so the difference from the FILETIME epoch needs
        ' no scaling.
        Return CStr((day - New Date(1601, 1, 1)).Ticks)
    End Function

    Private Function Sid(ByVal rid As Integer) As String
        ' The rid's four bytes from BitConverter, in the machine's byte order, are appended as hex
        ' after a fixed prefix; on little-endian hardware rid 500 adds F4010000.
        Return "X'010500000000000515000000010000000200000003000000" & BitConverter.ToString(BitConverter.GetBytes(rid)).Replace("-", "") & "'"
    End Function

    Private Function User(ByVal cn As String, ByVal ou As String, ByVal rid As Integer, ByVal accountControl As String,
                          ByVal pwdLastSet As String, ByVal lastLogon As String, ByVal ParamArray more() As String) As String
        ' DN and distinguishedName get the same string, so the two columns always agree for users.
        Dim dn As String = "CN=" & cn & ",OU=" & ou & ",DC=example,DC=com"
        ' The fixed pairs come first and more last, so a pair in more overrides a default through
        ' Fields.
        Return Line({"DN", dn, "objectClass", "user", "cn", cn, "distinguishedName", dn, "name", cn,
                     "whenCreated", "20240301000000.0Z", "whenChanged", "20261101000000.0Z", "userAccountControl", accountControl,
                     "badPwdCount", "0", "pwdLastSet", pwdLastSet, "lastLogonTimestamp", lastLogon, "accountExpires", Never,
                     "objectSid", Sid(rid)}.Concat(more).ToArray())
    End Function

    Private Function Group(ByVal cn As String, ByVal parent As String, ByVal groupType As String, ByVal members As String,
                           ByVal ParamArray more() As String) As String
        ' Every group shares the objectSid of rid 1300, and the group rows carry the largest
        ' whenChanged in the file.
        Return Line({"DN", "CN=" & cn & "," & parent & ",DC=example,DC=com", "objectClass", "group", "cn", cn, "name", cn,
                     "groupType", groupType, "member", members, "whenCreated", "20261205000000.0Z",
                     "whenChanged", "20261210120000.0Z", "objectSid", Sid(1300)}.Concat(more).ToArray())
    End Function

    Private Function Computer(ByVal cn As String, ByVal system As String) As String
        ' Computers share rid 1200 and have objectClass computer, so code that keeps only user
        ' rows skips them.
        Return Line("DN", "CN=" & cn & ",OU=Computers,DC=example,DC=com", "objectClass", "computer", "cn", cn, "name", cn,
                    "userAccountControl", "4096", "badPwdCount", "0", "pwdLastSet", Ticks(#11/1/2026#),
                    "lastLogonTimestamp", Ticks(#1/1/2026#), "accountExpires", Never, "whenCreated", "20230101000000.0Z",
                    "whenChanged", "20261001000000.0Z", "operatingSystem", system, "operatingSystemVersion", "10.0", "objectSid", Sid(1200))
    End Function

    ''' <summary>Writes csvde.txt into folder and returns its full name.</summary>
    Friend Function Write(ByVal folder As String) As String
        ' Nine DNs, CN=u1 to CN=u9 under OU=Staff, joined by semicolons; none of them has a row of
        ' its own.
        Dim allStaff As String = String.Join(";", Enumerable.Range(1, 9).Select(Function(i) "CN=u" & i & ",OU=Staff,DC=example,DC=com"))
        ' The header goes out unquoted, then the domainDNS row, the users with the one-field line
        ' "short" among them, the groups, the computers, the OU, its GPO and the trust.
        Dim lines As String() = {
            String.Join(",", Header),
            Line("DN", "DC=example,DC=com", "objectClass", "domainDNS", "name", "example", "whenCreated", "20200101000000.0Z",
                 "whenChanged", "20261201000000.0Z", "objectSid", "X'010400000000000515000000010000000200000003000000'",
                 "minPwdLength", "8", "pwdHistoryLength", "24", "maxPwdAge", "-36288000000000", "minPwdAge", "-864000000000",
                 "pwdProperties", "1", "lockoutDuration", "-18000000000", "lockoutThreshold", "5", "lockOutObservationWindow", "-18000000000"),
            User("John Smith", "Staff", 1105, "512", Ticks(#11/30/2026#), Ticks(#12/9/2026#), "displayName", "John Smith",
                 "givenName", "John", "sn", "Smith", "description", "Sales, north", "memberOf", "CN=Sales,OU=Groups,DC=example,DC=com"),
            User("Old User", "Staff", 1106, "514", Ticks(#1/1/2025#), Ticks(#2/1/2025#), "displayName", "Old User"),
            "short",
            User("Locked User", "Staff", 1107, "512", Ticks(#11/1/2026#), Ticks(#12/1/2026#), "badPwdCount", "5",
                 "description", "password Welcome01"),
            User("New User", "Staff", 1108, "512", "0", ""),
            User("svc backup", "Service", 1109, "66048", Ticks(#6/1/2026#), Ticks(#12/8/2026#), "description", "backup service account"),
            User("Admin One", "Admins", 500, "512", Ticks(#6/1/2026#), Ticks(#8/1/2026#), "adminCount", "1",
                 "memberOf", "CN=Domain Admins,CN=Users,DC=example,DC=com;CN=Sales,OU=Groups,DC=example,DC=com;CN=All Staff,OU=Groups,DC=example,DC=com;" &
                             "CN=g1,OU=Groups,DC=example,DC=com;CN=g2,OU=Groups,DC=example,DC=com;CN=g3,OU=Groups,DC=example,DC=com"),
            User("u1042", "Staff", 70000, "512", Ticks(#12/1/2026#), Ticks(#12/9/2026#), "cn", "ksmith", "description", "Smith"),
            Group("Domain Admins", "CN=Users", "-2147483646", "CN=Admin One,OU=Admins,DC=example,DC=com"),
            Group("Backup Operators", "CN=Builtin", "-2147483643", "", "description", "pwd holders"),
            Group("Sales", "OU=Groups", "2", "CN=John Smith,OU=Staff,DC=example,DC=com;CN=Admin One,OU=Admins,DC=example,DC=com"),
            Group("All Staff", "OU=Groups", "-2147483640", allStaff),
            Computer("WS01", "Windows 10 Pro"),
            Computer("SRV01", "Windows Server 2019"),
            Line("DN", "OU=Staff,DC=example,DC=com", "objectClass", "organizationalUnit", "name", "Staff", "description", "Staff",
                 "whenCreated", "20200101000000.0Z", "whenChanged", "20250101000000.0Z",
                 "gPLink", "[LDAP://cn={" & GpoGuid & "},cn=policies,cn=system,DC=example,DC=com;0]"),
            Line("DN", "CN={" & GpoGuid & "},CN=Policies,CN=System,DC=example,DC=com", "objectClass", "groupPolicyContainer",
                 "displayName", "Default Domain Policy", "whenCreated", "20200101000000.0Z", "whenChanged", "20250101000000.0Z"),
            Line("DN", "CN=partner.example,CN=System,DC=example,DC=com", "objectClass", "trustedDomain", "name", "partner.example",
                 "flatName", "PARTNER", "whenCreated", "20220202000000.0Z", "whenChanged", "20250101000000.0Z")}
        ' Naming the file csvde.txt makes the reports csvde_<number>_<name>.txt in the same
        ' folder, which is where Report reads them back.
        Dim fileName As String = Path.Combine(folder, "csvde.txt")
        ' WriteAllLines writes UTF-8 without a byte-order mark and ends every line, the last
        ' included, with the platform newline.
        File.WriteAllLines(fileName, lines)
        Return fileName
    End Function
End Module
