Imports System.Configuration
Imports Npgsql
Imports Cylaza.Mediware.CAS.Domain

Namespace Cylaza.Mediware.CAS.Core

    ''' <summary>
    ''' Reads and stores the theatre settings of a hospital. The connection string is named
    ''' "Theatre" in web.config.
    ''' </summary>
    Public Class TheaterBLL

        Public Function GetHospitals() As DataTable
            Return Query("SELECT mh_code, mhc_desc FROM hospital ORDER BY mh_code")
        End Function

        ''' <summary>Outlets of one type: "T" theatre, "L" lab.</summary>
        Public Function Getoutlets(type As String, hospital As String) As DataTable
            ' The type binds to @p0 and the hospital to @p1, so the arguments must come in that
            ' order; with no matching outlet the table has no rows.
            Return Query("SELECT ou_code, ouc_desc FROM outlet WHERE ouc_type = @p0 AND mh_code = @p1 ORDER BY ou_code", type, hospital)
        End Function

        Public Function DefaultOutlet(hospital As String) As DataTable
            ' One row with the default theatre outlet and the two day counts that SaveParameter
            ' writes as @p1 to @p3, or no row when the code matches no hospital.
            Return Query("SELECT mhc_def_thoucode, mhn_theateditblockdays, mhn_theatquerybackdays FROM hospital WHERE mh_code = @p0", hospital)
        End Function

        ''' <summary>The saved medical stores, each checked.</summary>
        Public Function GetExistingMedicalStores() As DataTable
            ' row_number numbers the stores 1, 2, ... in st_code order, and checked is the
            ' constant true, so every stored store comes back ticked; the inner join drops a saved
            ' code with no medical_store row.
            Return Query("SELECT row_number() OVER (ORDER BY s.st_code) AS slno, s.st_code, m.psc_desc, true AS checked " &
                         "FROM th_medical_store s JOIN medical_store m ON m.st_code = s.st_code ORDER BY s.st_code")
        End Function

        ''' <summary>The saved outlet rows, with the names of what each row points at.</summary>
        Public Function GetOutletWiseDetails(hospital As String) As DataTable
            ' The inner join keeps only rows whose ou_code names an outlet, while the left joins
            ' keep a row whose pharmacy, counters or lab are unset, giving NULL for both that code
            ' and its name.
            Return Query("SELECT n.ns_key, n.ou_code, o.ouc_desc, n.ph_code AS PharmacyOutletCode, p.phc_name AS PharmacyOutletName, " &
                         "n.pc_code AS PharmacyCounterCode, c.pcc_desc AS PharmacyCounterName, n.ou_labcode AS LabOutletCode, " &
                         "l.ouc_desc AS LabOutletName, n.cn_code AS LabCounterCode, k.cnc_desc AS LabCounterName, n.tc_needthrate, n.nsn_idletime " &
                         "FROM ns_param n JOIN outlet o ON o.ou_code = n.ou_code " &
                         "LEFT JOIN pharmacy p ON p.ph_code = n.ph_code LEFT JOIN pharmacy_counter c ON c.pc_code = n.pc_code " &
                         "LEFT JOIN outlet l ON l.ou_code = n.ou_labcode LEFT JOIN lab_counter k ON k.cn_code = n.cn_code " &
                         "WHERE n.mh_code = @p0 ORDER BY n.ns_key", hospital)
        End Function

        Public Function GetPharmacies(hospital As String) As DataTable
            Return Query("SELECT ph_code, phc_name FROM pharmacy WHERE mh_code = @p0 ORDER BY ph_code", hospital)
        End Function

        Public Function GetPHCounters(hospital As String) As DataTable
            ' pc_code comes back under the alias phcode, so a caller binding this table must read
            ' that column name.
            Return Query("SELECT pc_code AS phcode, pcc_desc FROM pharmacy_counter WHERE mh_code = @p0 ORDER BY pc_code", hospital)
        End Function

        Public Function GetBLCounters(hospital As String) As DataTable
            Return Query("SELECT cn_code, cnc_desc FROM lab_counter WHERE mh_code = @p0 ORDER BY cn_code", hospital)
        End Function

        ''' <summary>The five surgery-request flags.</summary>
        Public Function GetsurgreqparmList(hospital As String) As DataTable
            ' One row whose five columns are the flags SaveParameter writes as @p5 to @p9, in that
            ' order.
            Return Query("SELECT mhc_theatenablepatientreg, mhc_theatanaestreq, mhc_thallownonconfirmsurgreq, mhc_theatdiagreq, mhc_theatpaytype " &
                         "FROM hospital WHERE mh_code = @p0", hospital)
        End Function

        ''' <summary>The stored row of one theatre outlet.</summary>
        Public Function RetrieveParameters(outletCode As String) As DataTable
            Return Query("SELECT ns_key, ou_code, ou_labcode, tc_needthrate FROM ns_param WHERE ou_code = @p0 ORDER BY ns_key", outletCode)
        End Function

        ''' <summary>The approval, alert, SMS, wait-time, fee and display settings.</summary>
        Public Function RetrieveApprovalBookingAlertParameters(hospital As String) As DataTable
            ' h.* returns every hospital column, and three left joins to fee_service add the code
            ' and description of each fee under its own alias; an unset fee leaves the hospital
            ' row in place with NULLs, but a missing fee_service table fails the whole query.
            Return Query("SELECT h.*, s.sv_code AS SurgeronFeeCode, s.svc_desc AS SurgeronFeeDesc, " &
                         "a.sv_code AS AnesthesiologistFeeCode, a.svc_desc AS AnesthesiologistFeeDesc, " &
                         "c.sv_code AS AnesthesiaFeeCode, c.svc_desc AS AnesthesiaFeeDesc FROM hospital h " &
                         "LEFT JOIN fee_service s ON s.sv_code = h.mhc_surgeonfee LEFT JOIN fee_service a ON a.sv_code = h.mhc_anaesthfee " &
                         "LEFT JOIN fee_service c ON c.sv_code = h.mhc_anaesthcharge WHERE h.mh_code = @p0", hospital)
        End Function

        ''' <summary>Medical stores whose name holds the text, for the picker.</summary>
        Public Function GetMedicalStores(name As String) As DataTable
            ' ILIKE matches case-insensitively anywhere in the name, so "surg" finds "Surgical
            ' Supplies Store"; an empty text matches every store. The code and label aliases are
            ' the keys Lookup writes to JSON.
            Return Query("SELECT st_code AS code, psc_desc AS label FROM medical_store WHERE psc_desc ILIKE '%' || @p0 || '%' ORDER BY psc_desc", name)
        End Function

        ''' <summary>Fee services whose name holds the text, for the pickers.</summary>
        Public Function GetFeeServices(name As String) As DataTable
            ' Same matching as GetMedicalStores, ordered by description: "ANEST" yields
            ' "Anesthesia Gas Charges" before "Anesthesiologist Visit Fee".
            Return Query("SELECT sv_code AS code, svc_desc AS label FROM fee_service WHERE svc_desc ILIKE '%' || @p0 || '%' ORDER BY svc_desc", name)
        End Function

        ''' <summary>
        ''' Stores the settings, the medical stores and the outlet rows of a hospital in one
        ''' transaction. False, with nothing stored, when the hospital has no row.
        ''' </summary>
        Public Function SaveParameter(parameter As THParameterDto, hospital As String) As Boolean
            ' Only the first entry is used; an empty list throws here before any connection opens,
            ' and MedicalStores and NurseParamList must be non-Nothing for the loops below.
            Dim request As SurgeryRequestparamDto = parameter.SurgeryRequestparamlist(0)
            ' Leaving this block without the Commit below, on the False return or on any
            ' exception, disposes the transaction uncommitted, so it rolls back and a failed
            ' outlet row also undoes the hospital UPDATE.
            Using connection = Connect(), transaction = connection.BeginTransaction()
                ' Values bind by position, @p0 the hospital and @p1 to @p30 in argument order.
                ' NULLIF stores an empty outlet or fee code as NULL; COALESCE keeps the stored
                ' change-outlet flag when changeOutletStatus is Nothing, sent as DBNull. Unset
                ' integers store 0.
                If Execute(connection, "UPDATE hospital SET mhc_def_thoucode = NULLIF(@p1, ''), mhn_theatquerybackdays = @p2, " &
                           "mhn_theateditblockdays = @p3, mhc_thchangeoutlet = COALESCE(@p4, mhc_thchangeoutlet), " &
                           "mhc_theatenablepatientreg = @p5, mhc_theatanaestreq = @p6, mhc_thallownonconfirmsurgreq = @p7, " &
                           "mhc_theatdiagreq = @p8, mhc_theatpaytype = @p9, mhc_chksurgeonavailabiliity = @p10, " &
                           "mhc_chkanaesthavailabiliity = @p11, mhc_chkcirnurseavailabiliity = @p12, mhc_chkequipavailabiliity = @p13, " &
                           "mhc_chkscrupnurseavailabiliity = @p14, mhc_surgeonaprovalreqd = @p15, mhc_anaesthaprovalreqd = @p16, " &
                           "mhc_equipmentaprovalreqd = @p17, mhc_circulnsaprovalreqd = @p18, mhc_scrupnsaprovalreqd = @p19, " &
                           "mhc_ersmstoanesth = @p20, mhc_ersmstosurgeon = @p21, mhc_ersmstonurse = @p22, mhc_sternalenable = @p23, " &
                           "mhc_thsreqadmntype = @p24, mhc_thsreqotherdetails = @p25, mhn_pendresouraprvlhrs = @p26, " &
                           "mhc_allowsummarysurgfee = @p27, mhc_surgeonfee = NULLIF(@p28, ''), mhc_anaesthfee = NULLIF(@p29, ''), " &
                           "mhc_anaesthcharge = NULLIF(@p30, '') WHERE mh_code = @p0",
                           hospital, parameter.DefaultOutlet, parameter.QueryBackDays, parameter.BlockBackDays, parameter.changeOutletStatus,
                           request.EnableRegistration, request.Anesthesiologistreq, request.AllowNonConfirmedRqst, request.Diagnosistreq,
                           request.ShowPaymenttype, request.AlertAvlSurgeon, request.AlertAvlAnth, request.AlertAvlCircular,
                           request.AlertAvlEquipt, request.AlertAvlScruNurse, request.AproSurgeon, request.AproAnth, request.AproEquipt,
                           request.AproCirNurse, request.AproScrubNurse, request.EMGSMSAnth, request.EMGSMSSurgeon, request.EMGSMSNurse,
                           request.StenClosur, request.ShowBookingType, request.ShowOtherDetl, request.ApprovalTimingRange,
                           request.AllowSurgeryFee, request.SurgeonFee, request.AnesthesiologistFee, request.AnesthesiaFee) = 0 Then
                    ' No hospital row matched; the transaction is disposed uncommitted and nothing
                    ' is stored.
                    Return False
                End If

                ' Empties the whole table, with no hospital condition, then inserts one row per
                ' listed store, so a store left out of the list is removed.
                Execute(connection, "DELETE FROM th_medical_store")
                For Each store In parameter.MedicalStores
                    Execute(connection, "INSERT INTO th_medical_store (st_code) VALUES (@p0)", store.Store)
                Next

                For Each row In parameter.NurseParamList
                    ' An empty or Nothing NsKey marks a row never stored, which is inserted; any
                    ' other key updates the row with that ns_key.
                    If String.IsNullOrEmpty(row.NsKey) Then
                        ' ns_key is left for the table to assign, 3 for the third row in the
                        ' tests. NULLIF stores empty values as NULL, and a non-numeric idle time
                        ' fails the cast and rolls back the whole save.
                        Execute(connection, "INSERT INTO ns_param (mh_code, ou_code, ph_code, pc_code, ou_labcode, cn_code, tc_needthrate, nsn_idletime) " &
                                "VALUES (@p0, @p1, NULLIF(@p2, ''), NULLIF(@p3, ''), NULLIF(@p4, ''), NULLIF(@p5, ''), NULLIF(@p6, ''), NULLIF(@p7, '')::integer)",
                                hospital, row.Outlet, row.Pharmacy, row.Pcounter, row.Lab, row.Lcounter, row.showSR, row.idleTime)
                    Else
                        ' The key text is cast to integer and the outlet code may change with it;
                        ' nothing here deletes an ns_param row.
                        Execute(connection, "UPDATE ns_param SET ou_code = @p1, ph_code = NULLIF(@p2, ''), pc_code = NULLIF(@p3, ''), " &
                                "ou_labcode = NULLIF(@p4, ''), cn_code = NULLIF(@p5, ''), tc_needthrate = NULLIF(@p6, ''), " &
                                "nsn_idletime = NULLIF(@p7, '')::integer WHERE ns_key = @p0::integer",
                                row.NsKey, row.Outlet, row.Pharmacy, row.Pcounter, row.Lab, row.Lcounter, row.showSR, row.idleTime)
                    End If
                Next

                ' Reaching this commit is the only way a save is kept.
                transaction.Commit()
            End Using
            Return True
        End Function

        Private Shared Function Connect() As NpgsqlConnection
            Dim connection As New NpgsqlConnection(ConfigurationManager.ConnectionStrings("Theatre").ConnectionString)
            connection.Open()
            Return connection
        End Function

        ''' <summary>Makes a command whose values are the parameters @p0, @p1, ... in order.</summary>
        Private Shared Function Command(connection As NpgsqlConnection, sql As String, values() As Object) As NpgsqlCommand
            Dim result As New NpgsqlCommand(sql, connection)
            For i As Integer = 0 To values.Length - 1
                ' The name p0, p1, ... matches @p0, @p1 in the SQL; Nothing becomes DBNull so SQL
                ' sees NULL, and AddWithValue takes the database type from the value's .NET type.
                result.Parameters.AddWithValue("p" & i, If(values(i), DBNull.Value))
            Next
            Return result
        End Function

        Private Shared Function Query(sql As String, ParamArray values() As Object) As DataTable
            Dim table As New DataTable
            ' Each query opens its own connection; Fill leaves an already open connection open, so
            ' the Using is what closes it.
            Using connection = Connect(), adapter As New NpgsqlDataAdapter(Command(connection, sql, values))
                adapter.Fill(table)
            End Using
            Return table
        End Function

        Private Shared Function Execute(connection As NpgsqlConnection, sql As String, ParamArray values() As Object) As Integer
            Using statement = Command(connection, sql, values)
                Return statement.ExecuteNonQuery()
            End Using
        End Function

    End Class

End Namespace
