Imports System.Globalization
Imports Cylaza.Sysatro.CAS.Domain
Imports Npgsql

Namespace Cylaza.Sysatro.CAS.Core
    ''' <summary>
    ''' Outpatient visits waiting to be closed, their bills and receipts, and the closing itself.
    ''' </summary>
    Public Class OPVisitCloseBLL

        ''' <summary>The database's date as dd/MM/yyyy.</summary>
        Public Function GetDate() As String
            ' The query has no FROM, so it always returns exactly one row and one column. The date
            ' comes from the database server's clock, not the web server's.
            Return DataAccess.GetTable("SELECT to_char(current_date, 'DD/MM/YYYY')").Rows(0)(0).ToString
        End Function

        ''' <summary>
        ''' The visits not yet closed that match the criteria, a SQL condition on the aliases
        ''' VISITKEY (the visit detail) and visitmast (the visit).
        ''' </summary>
        Public Function GetVisitPendingList(ByVal criteria As String) As DataTable
            ' criteria is appended as raw SQL after "vsc_closed = 'N' AND", so it must be a
            ' complete, non-empty condition that uses only the aliases and tables joined here.
            ' visitdate and visittime both carry vsd_date, one for the page to format as a date
            ' and one as a time. The two LEFT JOINs keep visits that have no closing reason or
            ' preparing user yet, with those columns null.
            Return DataAccess.GetTable(
                "SELECT VISITKEY.vsd_date AS visitdate, VISITKEY.vsd_date AS visittime, VISITKEY.pt_no, patient.pt_photo AS ptphoto," &
                " patient.sac_alias, patient.ptc_ptname, doctor.do_name AS docname, closing_reason.rsc_desc AS reason," &
                " VISITKEY.vsd_closeremarks AS remarks, prepuser.usc_name AS prepuser, VISITKEY.vsd_closeprepdate," &
                " visitmast.vsc_slno, VISITKEY.do_code, visitmast.vsc_authremarks" &
                " FROM op_visit visitmast" &
                " JOIN op_visit_detail VISITKEY ON VISITKEY.vsc_slno = visitmast.vsc_slno" &
                " JOIN patient ON patient.pt_no = VISITKEY.pt_no" &
                " JOIN doctor ON doctor.do_code = VISITKEY.do_code" &
                " LEFT JOIN closing_reason ON closing_reason.rs_code = VISITKEY.vsd_closereason" &
                " LEFT JOIN users prepuser ON prepuser.us_code = VISITKEY.vsd_closeprepuser" &
                " WHERE visitmast.vsc_closed = 'N' AND " & criteria &
                " ORDER BY VISITKEY.vsd_date")
        End Function

        ''' <summary>The visit's bills for that doctor that are not yet collected.</summary>
        Public Function GetOPBills(ByVal vscslno As String, ByVal docode As String, ByVal billType As String) As DataTable
            ' A bill with a null rpc_slno has no receipt, meaning it is not collected yet. The
            ' caller only needs to know whether any row comes back, so each row holds just the
            ' doctor code and a fixed label column.
            Return DataAccess.GetTable(
                "SELECT do_code, ' OP Bills ' AS ""'OPBILLS'"" FROM op_bill" &
                " WHERE vsc_slno = @p0 AND do_code = @p1 AND rpc_slno IS NULL", vscslno, docode)
        End Function

        ''' <summary>The visit's bills for the patient that are not yet collected.</summary>
        Public Function GetBillDetails(ByVal vscslno As String, ByVal ptnum As String) As DataTable
            ' Uses the same test for an uncollected bill as GetOPBills, but covers every doctor of
            ' the visit and is narrowed to the patient. The inner joins drop any bill whose
            ' patient or user row is missing. Rows are ordered by date, then by bill number.
            Return DataAccess.GetTable(
                "SELECT op_bill.pt_no, patient.ptc_ptname AS pt_ptname, op_bill.rp_type AS type, op_bill.rp_no, op_bill.rpd_date," &
                " op_bill.counter, op_bill.netamt, op_bill.insured, users.usc_name" &
                " FROM op_bill JOIN patient ON patient.pt_no = op_bill.pt_no JOIN users ON users.us_code = op_bill.us_code" &
                " WHERE op_bill.vsc_slno = @p0 AND op_bill.pt_no = @p1 AND op_bill.rpc_slno IS NULL" &
                " ORDER BY op_bill.rpd_date, op_bill.rp_no", vscslno, ptnum)
        End Function

        ''' <summary>The receipts of the visit: its bills that were collected.</summary>
        Public Function GetRecieptDetails(ByVal vscslno As String) As DataTable
            ' Takes the rows that GetBillDetails leaves out, the collected bills, and renames
            ' counter and rp_no to the rpc_ names that OPVisitCloseDto.RPCCNT and RPCCODE mirror.
            ' The tests expect a visit with two receipts to give two close entries.
            Return DataAccess.GetTable(
                "SELECT counter AS rpc_cnt, rp_no AS rpc_code, rpc_slno FROM op_bill" &
                " WHERE vsc_slno = @p0 AND rpc_slno IS NOT NULL ORDER BY rpc_slno", vscslno)
        End Function

        ''' <summary>The serial number of the visit's detail row.</summary>
        Public Function GetVisitDetails(ByVal vscslno As String) As String
            ' Several detail rows may come back, but only the first is used.
            Dim dt As DataTable = DataAccess.GetTable("SELECT vsd_slno FROM op_visit_detail WHERE vsc_slno = @p0", vscslno)
            ' A visit without a detail row gives an empty string, not Nothing.
            Return If(dt.Rows.Count > 0, dt.Rows(0)(0).ToString, "")
        End Function

        ''' <summary>
        ''' Stores the close entries and marks their visits closed, all in one transaction.
        ''' </summary>
        Public Function SaveVisitCloseEntryfromPendingList(ByVal entries As List(Of OPVisitCloseDto), ByVal moduleName As String) As Boolean
            ' One connection serves every entry, so all the inserts and updates run inside the
            ' single transaction opened on it.
            Using conn As NpgsqlConnection = DataAccess.OpenConnection()
                Using tran As NpgsqlTransaction = conn.BeginTransaction()
                    ' A visit with several receipts arrives as several entries. It gets one
                    ' op_visit_close row per entry, and its UPDATE simply runs again for each.
                    For Each entry As OPVisitCloseDto In entries
                        ' The values bind to @p0..@p15 in the order listed, matching the column
                        ' list. CLOSEDDATE must match "dd/MM/yyyy hh:mm:ss tt" in the current
                        ' culture, a 12-hour clock with an AM/PM designator. Text that doesn't
                        ' match throws FormatException, which leaves the Using blocks without
                        ' Commit, so no entry is kept.
                        DataAccess.CreateCommand(conn,
                            "INSERT INTO op_visit_close (vsc_slno, vsd_slno, mhcode, do_code, pt_no, rpc_cnt, rpc_code, rpc_slno," &
                            " opcslno_cash, opcslno_credit, reason, remarks, closed_uscode, closed_date, ip, bill_status)" &
                            " VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8, @p9, @p10, @p11, @p12, @p13, @p14, @p15)",
                            entry.VSCSLNOUNIQ, entry.VISITDTLSLNO, entry.MHCODE, entry.DOCODE, entry.PAT_id, entry.RPCCNT,
                            entry.RPCCODE, entry.RPCSLNO, entry.OPCSLNOCASH, entry.OPCSLNOCREDIT, entry.REASON, entry.REMARKS,
                            entry.CLOSEDUSCODE, DateTime.ParseExact(entry.CLOSEDDATE, "dd/MM/yyyy hh:mm:ss tt", CultureInfo.CurrentCulture),
                            entry.IP, entry.BillStatus).ExecuteNonQuery()
                        ' Setting vsc_closed to 'Y' removes the visit from GetVisitPendingList,
                        ' which only lists 'N'.
                        DataAccess.CreateCommand(conn, "UPDATE op_visit SET vsc_closed = 'Y' WHERE vsc_slno = @p0", entry.VSCSLNOUNIQ).ExecuteNonQuery()
                    Next
                    ' Reached only when every statement has succeeded.
                    tran.Commit()
                End Using
            End Using
            ' On return the result is always True; a failure reaches the caller as an exception,
            ' not as False.
            Return True
        End Function
    End Class
End Namespace
