Namespace Cylaza.Mediware.CAS.Domain
    ''' <summary>The TV display system: its calling rooms, the pharmacy bills to dispense and the calls that the TV display shows.</summary>
    Public Class TVDisplaySystemBLL

        ''' <summary>The calling rooms of a location and display type ("PDR": pharmacy dispensing), narrowed by equipment, doctor and outlet where given.</summary>
        Public Function GetDisplayRoomForEqAndDoc(locationCode As String, equipmentCode As String, doctorCode As String, displayType As String, outletCode As String) As DataTable
            Return GetTable("SELECT TRN_SLNO, TRC_DISPLAYNAME FROM TV_ROOM WHERE TRC_LOCATION = @p0 AND TRC_DISPLAYTYPE = @p3" &
                            " AND (@p1 = '' OR TRC_EQCODE = @p1) AND (@p2 = '' OR TRC_DOCCODE = @p2) AND (@p4 = '' OR OU_CODE = @p4)" &
                            " ORDER BY TRC_DISPLAYNAME", locationCode, equipmentCode, doctorCode, displayType, outletCode)
        End Function

        ''' <summary>An outlet's pharmacy bills from fromDate to toDate (whole days), "P" those pending, "C" those dispensed,
        ''' narrowed by bill number, patient number and part of the name where given.</summary>
        Public Function GetPharmacyDispensingDetl(fromDate As Date, toDate As Date, billNo As String, outletCode As String, modules As String,
                                                  patientNo As String, patientName As String, types As String) As DataTable
            Return GetTable("SELECT B.BMC_SLNO, B.BMC_BILLNO, DATE_FORMAT(B.BMD_DATE, '%d/%m/%Y') AS BMD_DATE, B.BMC_CACR, B.BMC_TOKENNO," &
                            " B.CN_CODE, B.OU_CODE, P.PT_NO, P.PTC_NAME, P.PTC_AGE, P.PTC_SEX, P.PTC_ADD1, P.PTC_ADD2, P.PTC_ADD3," &
                            " B.BMC_DOCTOR, B.BMN_AMOUNT, P.PTC_PHOTO FROM PHARMACY_BILL B JOIN PATIENT P ON P.PT_NO = B.PT_NO" &
                            " WHERE B.OU_CODE = @p0 AND B.BMD_DATE >= @p1 AND B.BMD_DATE < @p2 AND B.BMC_DISPENSED = @p3" &
                            " AND (@p4 = '' OR B.BMC_BILLNO = @p4) AND (@p5 = '' OR B.PT_NO = @p5)" &
                            " AND (@p6 = '' OR P.PTC_NAME LIKE CONCAT('%', @p6, '%')) ORDER BY B.BMD_DATE, B.BMC_SLNO",
                            outletCode, fromDate.Date, toDate.Date.AddDays(1), If(types = "C", "Y", "N"), billNo, patientNo, patientName)
        End Function

        ''' <summary>The outlets whose description holds the filter (upper case, quotes doubled by the caller).</summary>
        Public Function GetOutletforDispensing(filter As String) As DataTable
            Return GetTable("SELECT OU_CODE, OUC_DESC FROM OUTLET WHERE UPPER(OUC_DESC) LIKE CONCAT('%', @p0, '%') ORDER BY OUC_DESC",
                            filter.Replace("''", "'"))
        End Function

        ''' <summary>Records a call of the patient to the room, for the TV display; True when saved.</summary>
        Public Function TV_SavePatient(patientNo As String, roomSlno As String, tokenNo As String, bmcSlno As String) As Boolean
            Return Execute("INSERT INTO TV_CALL (PT_NO, TRN_SLNO, TCC_TOKENNO, BMC_SLNO, TCD_CALLTIME) VALUES (@p0, @p1, @p2, @p3, NOW())",
                           patientNo, roomSlno, tokenNo, bmcSlno) > 0
        End Function

        ''' <summary>Marks the patient's bills dispensed by the user at the location; the serials come quoted
        ''' for an IN ('…') list (a','b, quotes doubled). True when saved.</summary>
        Public Function TV_SaveDataBill(bmcSlnoList As String, patientNo As String, userCode As String, locationCode As String) As Boolean
            Dim values As New List(Of Object) From {patientNo, userCode, locationCode}
            Dim marks As New List(Of String)
            For Each serial As String In bmcSlnoList.Split({"','"}, StringSplitOptions.None)
                marks.Add("@p" & values.Count)
                values.Add(serial.Replace("''", "'"))
            Next
            Return Execute("UPDATE PHARMACY_BILL SET BMC_DISPENSED = 'Y', BMC_DISPUSER = @p1, BMC_DISPLOC = @p2, BMD_DISPDATE = NOW()" &
                           " WHERE PT_NO = @p0 AND BMC_SLNO IN (" & String.Join(", ", marks) & ")", values.ToArray()) > 0
        End Function
    End Class
End Namespace
