Imports System.Text.RegularExpressions

''' <summary>
''' Data access for the admin screens (vendors, roles, customer roles) on the SSO database.
''' SQL text handed in by the screens is SQL Server dialect; it always runs through ToPostgreSql.
''' </summary>
Public Class SSODataAccess

    ''' <summary>
    ''' Group 1 is "select " plus an optional "distinct ", group 2 is the number, and group 3 is the
    ''' rest with trailing whitespace dropped. Singleline lets the rest span lines. It matches only
    ''' when top follows the statement's first select.
    ''' </summary>
    Private Shared ReadOnly SelectTop As New Regex("^(\s*select\s+(?:distinct\s+)?)top\s+(\d+)\s+(.*?)\s*$",
                                                   RegexOptions.IgnoreCase Or RegexOptions.Singleline)
    ''' <summary>
    ''' The lookahead skips statements that already say "delete from", so a "from" is never added
    ''' twice. "delete imsrole where roleid = 'A'" becomes "delete from imsrole where roleid = 'A'".
    ''' </summary>
    Private Shared ReadOnly DeleteWithoutFrom As New Regex("^(\s*delete\s+)(?!from\b)([\w.]+\s+where\b)",
                                                           RegexOptions.IgnoreCase)
    ''' <summary>
    ''' Quoted text is the first alternative, and '' counts as a quote inside it, so a whole literal
    ''' is matched before any like within it.
    ''' </summary>
    Private Shared ReadOnly QuotedTextOrLike As New Regex("'(?:[^']|'')*'|\blike\b", RegexOptions.IgnoreCase)

    ''' <summary>
    ''' Rewrites the two SQL Server forms PostgreSQL cannot parse, and like, and nothing else:
    ''' "select [distinct] top N rest" becomes "select [distinct] rest LIMIT N",
    ''' "delete table where" becomes "delete from table where",
    ''' like outside quoted text becomes ilike (SQL Server compares without case).
    ''' </summary>
    Public Shared Function ToPostgreSql(sql As String) As String
        ' A literal goes back unchanged, and the word like (in any case) becomes ilike. "where
        ' name like 'like%'" becomes "where name ilike 'like%'", and "not like" becomes "not
        ' ilike".
        sql = QuotedTextOrLike.Replace(sql, Function(m) If(m.Value.StartsWith("'"), m.Value, "ilike"))
        Dim match As Match = SelectTop.Match(sql)
        If match.Success Then
            ' "select top 5 name from vendor order by name" becomes "select name from vendor order
            ' by name LIMIT 5". The return skips the delete rewrite, which a select could not
            ' match anyway.
            Return match.Groups(1).Value & match.Groups(3).Value & " LIMIT " & match.Groups(2).Value
        End If
        Return DeleteWithoutFrom.Replace(sql, "$1from $2")
    End Function

#Region "Vendors"

    ''' <summary>Vendor list: Tables(0) total count, Tables(1) page info, Tables(2) the rows of the page.</summary>
    Public Function GetVendorList(sql As String, whereClause As String, sort As String, pageNumber As Integer, pageSize As Integer) As DataSet
        ' The caller's SQL, filter and sort are paged by GetPage.
        Return GetPage(sql, whereClause, sort, pageNumber, pageSize)
    End Function

    ''' <summary>Vendor user names at Tables(1) (column UserName).</summary>
    Public Function PopulateUserNameList() As DataSet
        ' WithCount puts the row count at Tables(0) ahead of the names.
        Return WithCount(Db.Query("select username as UserName from vendor order by username"))
    End Function

    ''' <summary>Vendor names at Tables(1) (column Name).</summary>
    Public Function PopulateVendorNameList() As DataSet
        ' distinct makes a name shared by several vendors appear once.
        Return WithCount(Db.Query("select distinct name as Name from vendor order by name"))
    End Function

    ''' <summary>
    ''' Saves an edited vendor. Empty license dates are stored as NULL; an empty editDate means now.
    ''' With checkConcurrency "Y" the row is only saved while its ConcurrencyId is still concurrencyId.
    ''' </summary>
    Public Function UpdateVendorInfo(id As Integer, identifier As Integer, name As String, userName As String,
                                     password As String, block As String, licenseKey As String,
                                     licenseStartDate As String, licenseEndDate As String,
                                     loginRedirectUrl As String, killSessionUrl As String, enableKillSessionUrl As Boolean,
                                     addOper As String, addDate As Date, editOper As String, concurrencyId As Integer,
                                     isTIMSSVendor As Boolean, isAdminVendor As Boolean, emailAddress As String,
                                     editDate As String, checkConcurrency As String) As Boolean
        ' concurrencyid is set to the passed value plus one, not the stored value plus one. For
        ' example, a screen that read 7 saves 8, and another screen still holding 7 then matches
        ' no row when the check is on.
        Dim sql As String = "update vendor set name = @name, identifier = @identifier, username = @username, " &
                            "password = @password, block = @block, licensekey = @licensekey, " &
                            "licensestartdate = @licensestartdate, licenseenddate = @licenseenddate, " &
                            "loginredirecturl = @loginredirecturl, killsessionurl = @killsessionurl, " &
                            "enablekillsessionurl = @enablekillsessionurl, addoper = @addoper, adddate = @adddate, " &
                            "editoper = @editoper, editdate = @editdate, concurrencyid = @concurrencyid + 1, " &
                            "istimssvendor = @istimssvendor, isadminvendor = @isadminvendor, emailaddress = @emailaddress " &
                            "where id = @id"
        ' Without "Y" the row is saved whatever its concurrencyid is, and it still becomes
        ' concurrencyId + 1.
        If checkConcurrency = "Y" Then sql &= " and concurrencyid = @concurrencyid"
        Dim edited As Object = DateOrNothing(editDate)
        ' An empty or blank editDate is stamped with the service clock's now.
        If edited Is Nothing Then edited = ServiceLocator.DateTime.Now
        ' The result is True only when exactly one row changed. A missing id or a stale
        ' concurrencyId gives False.
        Return Db.Execute(sql,
                          "id", id, "name", name, "identifier", identifier, "username", userName,
                          "password", password, "block", block, "licensekey", licenseKey,
                          "licensestartdate", DateOrNothing(licenseStartDate), "licenseenddate", DateOrNothing(licenseEndDate),
                          "loginredirecturl", loginRedirectUrl, "killsessionurl", killSessionUrl,
                          "enablekillsessionurl", enableKillSessionUrl, "addoper", addOper, "adddate", addDate,
                          "editoper", editOper, "editdate", edited, "concurrencyid", concurrencyId,
                          "istimssvendor", isTIMSSVendor, "isadminvendor", isAdminVendor, "emailaddress", emailAddress) = 1
    End Function

    ''' <summary>Adds a vendor under the next free id, which comes back in id. Empty license dates are stored as NULL.</summary>
    Public Function CreateVendor(name As String, identifier As Integer, userName As String,
                                 password As String, block As String, licenseKey As String,
                                 licenseStartDate As String, licenseEndDate As String,
                                 loginRedirectUrl As String, killSessionUrl As String, enableKillSessionUrl As Boolean,
                                 addOper As String, addDate As Date, editOper As String, concurrencyId As Integer,
                                 isTIMSSVendor As Boolean, isAdminVendor As Boolean, emailAddress As String,
                                 ByRef id As Integer) As Boolean
        ' The id is max(id) + 1, worked out inside the insert's select. The aggregate over vendor
        ' gives one row even on an empty table, so the first vendor gets 1, and RETURNING hands
        ' the id to Scalar.
        id = CInt(Db.Scalar("insert into vendor (id, name, identifier, username, password, block, licensekey, " &
                            "licensestartdate, licenseenddate, loginredirecturl, killsessionurl, enablekillsessionurl, " &
                            "addoper, adddate, editoper, concurrencyid, istimssvendor, isadminvendor, emailaddress) " &
                            "select coalesce(max(id), 0) + 1, @name, @identifier, @username, @password, @block, @licensekey, " &
                            "@licensestartdate, @licenseenddate, @loginredirecturl, @killsessionurl, @enablekillsessionurl, " &
                            "@addoper, @adddate, @editoper, @concurrencyid, @istimssvendor, @isadminvendor, @emailaddress from vendor returning id",
                            "name", name, "identifier", identifier, "username", userName,
                            "password", password, "block", block, "licensekey", licenseKey,
                            "licensestartdate", DateOrNothing(licenseStartDate), "licenseenddate", DateOrNothing(licenseEndDate),
                            "loginredirecturl", loginRedirectUrl, "killsessionurl", killSessionUrl,
                            "enablekillsessionurl", enableKillSessionUrl, "addoper", addOper, "adddate", addDate,
                            "editoper", editOper, "concurrencyid", concurrencyId,
                            "istimssvendor", isTIMSSVendor, "isadminvendor", isAdminVendor, "emailaddress", emailAddress))
        ' True is returned whenever the insert did not throw.
        Return True
    End Function

    ''' <summary>Every web service with the vendor's grant row if any: Id, Name, VendorId, GrantAccess.</summary>
    Public Function GetAvailableWS(vendorId As Integer) As DataTable
        ' The left join keeps every web service. Services the vendor has no grant row for come
        ' back with NULL VendorId and GrantAccess.
        Return Db.Query("select w.id as Id, w.name as Name, s.vendorid as VendorId, s.grantaccess as GrantAccess " &
                        "from webservice w left join vendorwebservicesecurity s " &
                        "on s.webserviceid = w.id and s.vendorid = @vendorid order by w.name",
                        "vendorid", vendorId)
    End Function

    Public Sub WebServiceSecurityGrantAccess(vendorId As Integer, webServiceId As Integer, user As String)
        ' "on conflict" needs a unique key on (vendorid, webserviceid). For an existing row only
        ' grantaccess is set to 1, and its addoper and adddate are kept.
        Db.Execute("insert into vendorwebservicesecurity (vendorid, webserviceid, grantaccess, addoper, adddate) " &
                   "values (@vendorid, @webserviceid, 1, @oper, @now) " &
                   "on conflict (vendorid, webserviceid) do update set grantaccess = 1",
                   "vendorid", vendorId, "webserviceid", webServiceId, "oper", user, "now", ServiceLocator.DateTime.Now)
    End Sub

    ''' <summary>Removes the grant row, so a vendor without grants has no rows that keep it from being deleted.</summary>
    Public Sub WebServiceSecurityDenyAccess(vendorId As Integer, webServiceId As Integer, user As String)
        Db.Execute("delete from vendorwebservicesecurity where vendorid = @vendorid and webserviceid = @webserviceid",
                   "vendorid", vendorId, "webserviceid", webServiceId)
    End Sub

    ''' <summary>The first value of sql (a max) plus one; 1 when there is none.</summary>
    Public Function GetNextId(sql As String) As Integer
        ' The SQL goes through ToPostgreSql. A NULL value, such as max over an empty table, gives
        ' 1, and a max of 41 gives 42.
        Dim value As Object = Db.Scalar(ToPostgreSql(sql))
        If value Is Nothing Then Return 1
        Return Convert.ToInt32(value) + 1
    End Function

    ''' <summary>True when the count that sql selects is above zero.</summary>
    Public Function IschildRecordExist(sql As String) As Boolean
        ' Convert.ToInt64(Nothing) is 0, so a NULL or missing value counts as no child records.
        Return Convert.ToInt64(Db.Scalar(ToPostgreSql(sql))) > 0
    End Function

    Public Sub DeletevendorRecord(vendorId As Integer)
        ' Only the vendor row with this id is deleted.
        Db.Execute("delete from vendor where id = @id", "id", vendorId)
    End Sub

    ''' <summary>The sender address for vendor mail: the administrator vendor's e-mail address, or "".</summary>
    Public Function GetEmailAddress() As String
        ' With no administrator vendor that has a non-empty address, Convert.ToString(Nothing)
        ' gives "". With several, the lowest id wins.
        Return Convert.ToString(Db.Scalar("select emailaddress from vendor where isadminvendor " &
                                          "and coalesce(emailaddress, '') <> '' order by id limit 1"))
    End Function

#End Region

#Region "Roles"

    ''' <summary>Role list: Tables(0) total count, Tables(1) page info, Tables(2) the rows of the page.</summary>
    Public Function GetRoles(sql As String, whereClause As String, sort As String, pageNumber As Integer, pageSize As Integer) As DataSet
        ' The caller's SQL, filter and sort are paged by GetPage.
        Return GetPage(sql, whereClause, sort, pageNumber, pageSize)
    End Function

    ''' <summary>The rows of sql (and whereClause when given) at Tables(1), their count at Tables(0).</summary>
    Public Function GetRoleDetail(sql As String, whereClause As String) As DataSet
        ' The clause is joined with " and ", so sql must already contain a where. "select * from
        ' imsrole where isactive" with "roleid = 'A'" gives "… where isactive and roleid = 'A'".
        If Not String.IsNullOrEmpty(whereClause) Then sql &= " and " & whereClause
        Return WithCount(Db.Query(ToPostgreSql(sql)))
    End Function

    ''' <summary>The rows of sql at Tables(0).</summary>
    Public Function GetIMSJobInfo(sql As String) As DataSet
        ' The SQL goes through ToPostgreSql inside GetList.
        Return GetList(sql)
    End Function

    Public Function GetLastJobRunTime(sql As String) As String
        ' A NULL or missing value comes back as "".
        Return Convert.ToString(Db.Scalar(ToPostgreSql(sql)))
    End Function

    ''' <summary>Adds the role and its detail row of updateType in one statement.</summary>
    Public Function AddIMSRole(roleId As String, description As String, isActive As Boolean, isWebEnabled As Boolean,
                               roleTableSource As String, customerKeyTemplate As String, accessLevelType As Integer,
                               accessLevel1Criteria As String, accessLevel2Criteria As String, roleStartTime As Date,
                               addOper As String, updateType As String,
                               detailIsActive As Boolean, sqlCriteria As String, runInterval As Integer) As Boolean
        ' The data-modifying CTE inserts the role and feeds its roleid to the detail insert in the
        ' same statement. The count Execute reports is that of the outer detail insert, so True
        ' means one detail row was added.
        Return Db.Execute("with role as (insert into imsrole (roleid, roledescription, isactive, iswebenabled, " &
                          "roletablesource, customerkeytemplate, accessleveltype, accesslevel1criteria, accesslevel2criteria, " &
                          "rolestarttime, addoper, adddate) values (@roleid, @description, @isactive, @iswebenabled, " &
                          "@roletablesource, @customerkeytemplate, @accessleveltype, @criteria1, @criteria2, " &
                          "@rolestarttime, @oper, @now) returning roleid) " &
                          "insert into imsroledetail (roleid, updatetype, isactive, sqlcriteria, runinterval, addoper, adddate) " &
                          "select roleid, @updatetype, @detailisactive, @sqlcriteria, @runinterval, @oper, @now from role",
                          "roleid", roleId, "description", description, "isactive", isActive, "iswebenabled", isWebEnabled,
                          "roletablesource", roleTableSource, "customerkeytemplate", customerKeyTemplate,
                          "accessleveltype", accessLevelType, "criteria1", accessLevel1Criteria, "criteria2", accessLevel2Criteria,
                          "rolestarttime", roleStartTime, "oper", addOper, "now", ServiceLocator.DateTime.Now,
                          "updatetype", updateType, "detailisactive", detailIsActive,
                          "sqlcriteria", sqlCriteria, "runinterval", runInterval) = 1
    End Function

    ''' <summary>Saves the role and its detail row of updateType in one statement.</summary>
    Public Function UpdateIMSRole(roleId As String, description As String, isActive As Boolean, isWebEnabled As Boolean,
                                  roleTableSource As String, customerKeyTemplate As String, accessLevelType As Integer,
                                  accessLevel1Criteria As String, accessLevel2Criteria As String, roleStartTime As Date,
                                  editOper As String, updateType As String,
                                  detailIsActive As Boolean, sqlCriteria As String, runInterval As Integer,
                                  detailEditOper As String) As Boolean
        ' The detail row is updated only through the CTE's roleid, so it changes only when the
        ' role matched. The count is that of detail rows, so a role saved without a detail row of
        ' updateType gives False.
        Return Db.Execute("with role as (update imsrole set roledescription = @description, isactive = @isactive, " &
                          "iswebenabled = @iswebenabled, roletablesource = @roletablesource, " &
                          "customerkeytemplate = @customerkeytemplate, accessleveltype = @accessleveltype, " &
                          "accesslevel1criteria = @criteria1, accesslevel2criteria = @criteria2, " &
                          "rolestarttime = @rolestarttime, editoper = @oper, editdate = @now " &
                          "where roleid = @roleid returning roleid) " &
                          "update imsroledetail d set isactive = @detailisactive, sqlcriteria = @sqlcriteria, " &
                          "runinterval = @runinterval, editoper = @detailoper, editdate = @now " &
                          "from role where d.roleid = role.roleid and d.updatetype = @updatetype",
                          "roleid", roleId, "description", description, "isactive", isActive, "iswebenabled", isWebEnabled,
                          "roletablesource", roleTableSource, "customerkeytemplate", customerKeyTemplate,
                          "accessleveltype", accessLevelType, "criteria1", accessLevel1Criteria, "criteria2", accessLevel2Criteria,
                          "rolestarttime", roleStartTime, "oper", editOper, "now", ServiceLocator.DateTime.Now,
                          "updatetype", updateType, "detailisactive", detailIsActive,
                          "sqlcriteria", sqlCriteria, "runinterval", runInterval, "detailoper", detailEditOper) = 1
    End Function

    Public Function AddIMSRoleDetail(roleId As String, updateType As String, isActive As Boolean, sqlCriteria As String,
                                     runInterval As Integer, addOper As String) As Boolean
        ' The detail row is added for a role id and update type, and True means exactly one row
        ' was inserted.
        Return Db.Execute("insert into imsroledetail (roleid, updatetype, isactive, sqlcriteria, runinterval, addoper, adddate) " &
                          "values (@roleid, @updatetype, @isactive, @sqlcriteria, @runinterval, @oper, @now)",
                          "roleid", roleId, "updatetype", updateType, "isactive", isActive, "sqlcriteria", sqlCriteria,
                          "runinterval", runInterval, "oper", addOper, "now", ServiceLocator.DateTime.Now) = 1
    End Function

    Public Function UpdIMSRoleDetail(roleId As String, updateType As String, isActive As Boolean, sqlCriteria As String,
                                     runInterval As Integer, editOper As String) As Boolean
        ' Only the detail row of this role and update type changes, and True means exactly one row
        ' matched.
        Return Db.Execute("update imsroledetail set isactive = @isactive, sqlcriteria = @sqlcriteria, " &
                          "runinterval = @runinterval, editoper = @oper, editdate = @now " &
                          "where roleid = @roleid and updatetype = @updatetype",
                          "roleid", roleId, "updatetype", updateType, "isactive", isActive, "sqlcriteria", sqlCriteria,
                          "runinterval", runInterval, "oper", editOper, "now", ServiceLocator.DateTime.Now) = 1
    End Function

    ''' <summary>Deletes the roles under whereClause (their details and customer roles go with them); the count deleted.</summary>
    Public Function DeleteIMSRole(whereClause As String) As Integer
        ' The clause is appended after "where" and converted by ToPostgreSql, so like in it
        ' becomes ilike. The count returned is of imsrole rows only.
        Return Db.Execute(ToPostgreSql("delete from imsrole where " & whereClause))
    End Function

    ''' <summary>
    ''' The query of a role's job: the customer key column(s) ("col", "col|subcol" or "col | subcol")
    ''' from the role table under the criteria, ending with the where clause.
    ''' </summary>
    Public Function BuildJobQuery(sourceKeyColumns As String, tableName As String, criteria As String) As String
        Dim columns As New List(Of String)
        ' Blank parts are dropped, so "MasterCustomerId | SubCustomerId" gives the columns
        ' MasterCustomerId and SubCustomerId.
        For Each part As String In sourceKeyColumns.Split("|"c)
            If part.Trim() <> "" Then columns.Add(part.Trim())
        Next
        ' With table customer and criteria "x = 1 or y = 2" the query is "select MasterCustomerId,
        ' SubCustomerId from customer where (x = 1 or y = 2)". The parentheses keep the criteria
        ' together if more is appended.
        Return "select " & String.Join(", ", columns) & " from " & tableName & " where (" & criteria & ")"
    End Function

#End Region

#Region "Customer roles"

    ''' <summary>The rows of sql at Tables(0).</summary>
    Public Function GetList(sql As String) As DataSet
        Dim result As New DataSet()
        ' The single table keeps the name DataTable.Load gave it. Only Tables(0) is filled here.
        result.Tables.Add(Db.Query(ToPostgreSql(sql)))
        Return result
    End Function

    ''' <summary>True when sql selects any row.</summary>
    Public Function IsRecordExist(sql As String) As Boolean
        ' The whole result is loaded just to test whether it has a row.
        Return Db.Query(ToPostgreSql(sql)).Rows.Count > 0
    End Function

    Public Sub ExecuteGenericNonQuerySQLOnSSO(sql As String)
        ' The statement is converted by ToPostgreSql before it runs. Its row count is not
        ' returned.
        Db.Execute(ToPostgreSql(sql))
    End Sub

    ''' <summary>The SSO customer id (as text) of the member with this TIMSS vendor customer id, or "".</summary>
    Public Function GetCustomerId(vendorCustomerId As String) As String
        ' With no TIMSS link the result is "", and with several links the first value returned is
        ' used.
        Return Convert.ToString(Db.Scalar("select vc.customerid from vendorcustomer vc join vendor v on v.id = vc.vendorid " &
                                          "where v.istimssvendor and vc.vendorcustomerid = @vendorcustomerid",
                                          "vendorcustomerid", vendorCustomerId))
    End Function

    Public Function AddCustomerRole(roleId As String, customerId As String, searchName As String,
                                    manualOverride As Boolean, user As String) As Boolean
        ' A new customer role starts with disabled 0, and manualOverride is stored as 1 or 0. The
        ' customerId text is converted with Convert.ToInt32, which throws on non-numeric text.
        Return Db.Execute("insert into imsrolecustomer (roleid, customerid, searchname, manualoverride, disabled, addoper, adddate) " &
                          "values (@roleid, @customerid, @searchname, @manualoverride, 0, @oper, @now)",
                          "roleid", roleId, "customerid", Convert.ToInt32(customerId), "searchname", searchName,
                          "manualoverride", If(manualOverride, 1, 0), "oper", user, "now", ServiceLocator.DateTime.Now) = 1
    End Function

    Public Sub DeleteCustomerRole(whereClause As String)
        ' The clause is appended after "where" and converted by ToPostgreSql.
        Db.Execute(ToPostgreSql("delete from imsrolecustomer where " & whereClause))
    End Sub

    Public Sub UpdateCusRoleOverRide(roleId As String, customerId As String, manualOverride As Boolean, user As String)
        ' The flag is stored as 1 or 0 on the row of this role and customer, with the customerId
        ' text converted to a number.
        Db.Execute("update imsrolecustomer set manualoverride = @value, editoper = @oper, editdate = @now " &
                   "where roleid = @roleid and customerid = @customerid",
                   "value", If(manualOverride, 1, 0), "oper", user, "now", ServiceLocator.DateTime.Now,
                   "roleid", roleId, "customerid", Convert.ToInt32(customerId))
    End Sub

    Public Sub UpdateCusRoleDisabled(roleId As String, customerId As String, disabled As Boolean, user As String)
        ' The flag is stored as 1 or 0 on the row of this role and customer, with the customerId
        ' text converted to a number.
        Db.Execute("update imsrolecustomer set disabled = @value, editoper = @oper, editdate = @now " &
                   "where roleid = @roleid and customerid = @customerid",
                   "value", If(disabled, 1, 0), "oper", user, "now", ServiceLocator.DateTime.Now,
                   "roleid", roleId, "customerid", Convert.ToInt32(customerId))
    End Sub

#End Region

    ''' <summary>sql under whereClause in sort order: Tables(0) total count, Tables(1) page info, Tables(2) the page's rows.</summary>
    Private Shared Function GetPage(sql As String, whereClause As String, sort As String, pageNumber As Integer, pageSize As Integer) As DataSet
        ' The filter is appended with " where ", so sql must not already have one. The sort
        ' follows as order by.
        If Not String.IsNullOrEmpty(whereClause) Then sql &= " where " & whereClause
        If Not String.IsNullOrEmpty(sort) Then sql &= " order by " & sort
        ' The whole result is loaded, and the page is cut from it in memory.
        Dim rows As DataTable = Db.Query(ToPostgreSql(sql))

        ' Clone copies only the columns, so the page keeps the result's schema.
        Dim page As DataTable = rows.Clone()
        ' A pageNumber below 1 is treated as 1. With 25 rows, page 3 of size 10 starts at 20 and
        ' takes rows 20 to 24. Page 4 starts at 30 and takes nothing, and so does a pageSize of 0.
        Dim first As Integer = (Math.Max(pageNumber, 1) - 1) * pageSize
        For index As Integer = first To Math.Min(first + pageSize, rows.Rows.Count) - 1
            page.ImportRow(rows.Rows(index))
        Next

        Dim pageInfo As New DataTable("PageInfo")
        pageInfo.Columns.Add("PageNumber", GetType(Integer))
        pageInfo.Columns.Add("PageSize", GetType(Integer))
        ' The page info keeps pageNumber as passed, not the value after the lower limit of 1.
        pageInfo.Rows.Add(pageNumber, pageSize)

        ' TotalCount is the count of all rows before paging.
        Dim result As DataSet = WithCount(rows.Rows.Count)
        result.Tables.Add(pageInfo)
        ' The page table is named "Rows", the same name WithCount gives its rows table.
        page.TableName = "Rows"
        result.Tables.Add(page)
        Return result
    End Function

    ''' <summary>A DataSet with the row count at Tables(0) and the rows at Tables(1).</summary>
    Private Shared Function WithCount(rows As DataTable) As DataSet
        ' The table passed in is renamed and added to the set itself.
        Dim result As DataSet = WithCount(rows.Rows.Count)
        rows.TableName = "Rows"
        result.Tables.Add(rows)
        Return result
    End Function

    Private Shared Function WithCount(count As Integer) As DataSet
        ' A single "Total" table with one row holding the count; the overloads add their tables
        ' after it.
        Dim total As New DataTable("Total")
        total.Columns.Add("TotalCount", GetType(Integer))
        total.Rows.Add(count)
        Dim result As New DataSet()
        result.Tables.Add(total)
        Return result
    End Function

    ''' <summary>The date in text (as the screens show it), or Nothing (NULL) when the text is empty.</summary>
    Private Shared Function DateOrNothing(text As String) As Object
        ' Empty or whitespace text gives Nothing, which Db sends as NULL.
        If String.IsNullOrWhiteSpace(text) Then Return Nothing
        ' Convert.ToDateTime parses with the current culture and throws FormatException on text it
        ' cannot read.
        Return Convert.ToDateTime(text)
    End Function

End Class
