' Creates MySQL tables for the partial clsConnection class: each create method builds a CREATE
' TABLE statement as text and runs it with DB_EXECUTE on the given connection and database. Four
' of them first check the shared _dataTable. They do nothing when it is Nothing or when it already
' has a row matching the 데이터베이스 and 테이블명 pair. TnoteCreate instead hands a deferred create action
' to CheckTableStructure. A statement may also be passed to _dbEngineService.AppendEngineQuery
' before it runs: in some methods only when WSREC.DBEtc is "4", in others always.
' ViewVersionCreate is the only method that alters an existing table, adding vv_subversion when
' FieldExist reports that column missing.
Partial Public Class clsConnection

    ''' <summary>
    ''' Creates the wide table tbName: an auto-increment key, identifying fields, and groups of
    ''' columns repeated for slots 1 to 6 (for example hdl_1_hb through hdl_6_hb). It returns
    ''' without action when _dataTable is Nothing or already lists dbName with tbName, so a repeat
    ''' call for a known table is a no-op and does not fail on CREATE.
    ''' </summary>
    Private Sub HemoDialysisListCreate(myCon As MySql.Data.MySqlClient.MySqlConnection,
                                       dbName As String, tbName As String)
        Dim stQuery As String = ""
        ' A Nothing _dataTable means the existence check cannot run, and then nothing is created.
        If _dataTable Is Nothing = True Then Exit Sub
        ' The DataTable.Select filter puts dbName and tbName between single quotes and matches
        ' exact column values; any matching row means the table is already recorded.
        If _dataTable.Select($"데이터베이스 = '{dbName}' AND 테이블명 = '{tbName}'").Length > 0 Then
            Exit Sub
        End If


        ' Every fragment starts with a space and ends with ", ", which keeps tokens apart after
        ' concatenation and lets the PRIMARY KEY clause follow the last column directly; a column
        ' inserted above that clause needs the same trailing comma.
        stQuery = " CREATE TABLE " & tbName & " ("
        ' hdl_auto is the primary key and the only unique column in this table; the database fills
        ' it on insert.
        stQuery &= " hdl_auto DOUBLE NOT NULL AUTO_INCREMENT, "
        stQuery &= " hdl_saup VARCHAR(2) NOT NULL, "
        stQuery &= " hdl_year VARCHAR(4) NOT NULL, "
        stQuery &= " hdl_weibgu VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_chart VARCHAR(8) NOT NULL, "
        stQuery &= " hdl_jinchal VARCHAR(2) NOT NULL, "
        stQuery &= " hdl_docname VARCHAR(50) NOT NULL, "
        stQuery &= " hdl_docmeonheo VARCHAR(10) NOT NULL, "
        stQuery &= " hdl_suname VARCHAR(50) NOT NULL, "
        stQuery &= " hdl_sex VARCHAR(1) NOT NULL, "
        ' Dates such as hdl_birthday and hdl_ibymd are VARCHAR(8) text, not a date type, so they
        ' compare and sort as strings.
        stQuery &= " hdl_birthday VARCHAR(8) NOT NULL, "
        stQuery &= " hdl_ibymd VARCHAR(8) NOT NULL, "
        ' hdl_skcode and hdl_skname are the only columns here without NOT NULL, so only they can
        ' hold NULL. Every other column that lacks a DEFAULT has no fallback value when an insert
        ' omits it under strict SQL mode.
        stQuery &= " hdl_skcode TEXT, "
        stQuery &= " hdl_skname TEXT, "
        stQuery &= " hdl_hosgubun VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_status VARCHAR(1) NOT NULL, "
        ' This is the first group with six numbered copies: the six hdl_N_gubun columns are all
        ' VARCHAR(1) NOT NULL and the six hdl_N_count columns are all INTEGER NOT NULL.
        stQuery &= " hdl_1_gubun VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_1_count INTEGER NOT NULL, "
        stQuery &= " hdl_2_gubun VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_2_count INTEGER NOT NULL, "
        stQuery &= " hdl_3_gubun VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_3_count INTEGER NOT NULL, "
        stQuery &= " hdl_4_gubun VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_4_count INTEGER NOT NULL, "
        stQuery &= " hdl_5_gubun VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_5_count INTEGER NOT NULL, "
        stQuery &= " hdl_6_gubun VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_6_count INTEGER NOT NULL, "
        ' hdl_first1/hdl_firstymd1 and hdl_first2/hdl_firstymd2 each pair a one-character flag
        ' with an eight-character date, the same shape used later by hdl_N_hb and hdl_N_hdrug.
        stQuery &= " hdl_first1 VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_firstymd1 VARCHAR(8) NOT NULL, "
        stQuery &= " hdl_first2 VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_firstymd2 VARCHAR(8) NOT NULL, "
        stQuery &= " hdl_cause VARCHAR(1) NOT NULL, "
        ' Each condition block from hdl_heart to hdl_diabetic has a one-character flag, a
        ' VARCHAR(6) code, a VARCHAR(255) name and gubun flags. hdl_heart is the only block with
        ' four gubun columns; the other six blocks have one each.
        stQuery &= " hdl_heart VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_he_skcode VARCHAR(6) NOT NULL, "
        stQuery &= " hdl_he_skname VARCHAR(255) NOT NULL, "
        stQuery &= " hdl_he_gubun1 VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_he_gubun2 VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_he_gubun3 VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_he_gubun4 VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_brain VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_br_skcode VARCHAR(6) NOT NULL, "
        stQuery &= " hdl_br_skname VARCHAR(255) NOT NULL, "
        stQuery &= " hdl_br_gubun VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_liver VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_li_skcode VARCHAR(6) NOT NULL, "
        stQuery &= " hdl_li_skname VARCHAR(255) NOT NULL, "
        stQuery &= " hdl_li_gubun VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_stomach VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_st_skcode VARCHAR(6) NOT NULL, "
        stQuery &= " hdl_st_skname VARCHAR(255) NOT NULL, "
        stQuery &= " hdl_st_gubun VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_lungs VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_lu_skcode VARCHAR(6) NOT NULL, "
        stQuery &= " hdl_lu_skname VARCHAR(255) NOT NULL, "
        stQuery &= " hdl_lu_gubun VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_tumor VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_tu_skcode VARCHAR(6) NOT NULL, "
        stQuery &= " hdl_tu_skname VARCHAR(255) NOT NULL, "
        stQuery &= " hdl_tu_gubun VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_diabetic VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_di_skcode VARCHAR(6) NOT NULL, "
        stQuery &= " hdl_di_skname VARCHAR(255) NOT NULL, "
        stQuery &= " hdl_di_gubun VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_disability VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_distype VARCHAR(10) NOT NULL, "
        stQuery &= " hdl_height DOUBLE NOT NULL, "
        ' Each slot N has three weight columns: the flag hdl_N_wg_check plus DOUBLE before and
        ' after values, which gives 18 columns across the six slots.
        stQuery &= " hdl_1_wg_check VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_1_before_weight DOUBLE NOT NULL, "
        stQuery &= " hdl_1_after_weight DOUBLE NOT NULL, "
        stQuery &= " hdl_2_wg_check VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_2_before_weight DOUBLE NOT NULL, "
        stQuery &= " hdl_2_after_weight DOUBLE NOT NULL, "
        stQuery &= " hdl_3_wg_check VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_3_before_weight DOUBLE NOT NULL, "
        stQuery &= " hdl_3_after_weight DOUBLE NOT NULL, "
        stQuery &= " hdl_4_wg_check VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_4_before_weight DOUBLE NOT NULL, "
        stQuery &= " hdl_4_after_weight DOUBLE NOT NULL, "
        stQuery &= " hdl_5_wg_check VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_5_before_weight DOUBLE NOT NULL, "
        stQuery &= " hdl_5_after_weight DOUBLE NOT NULL, "
        stQuery &= " hdl_6_wg_check VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_6_before_weight DOUBLE NOT NULL, "
        stQuery &= " hdl_6_after_weight DOUBLE NOT NULL, "
        ' Each slot has four columns here: a flag, an eight-character date and two DOUBLE values,
        ' for 24 columns across slots 1 to 6.
        stQuery &= " hdl_1_appropriate VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_1_ap_date VARCHAR(8) NOT NULL, "
        stQuery &= " hdl_1_ap_value1 DOUBLE NOT NULL, "
        stQuery &= " hdl_1_ap_value2 DOUBLE NOT NULL, "
        stQuery &= " hdl_2_appropriate VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_2_ap_date VARCHAR(8) NOT NULL, "
        stQuery &= " hdl_2_ap_value1 DOUBLE NOT NULL, "
        stQuery &= " hdl_2_ap_value2 DOUBLE NOT NULL, "
        stQuery &= " hdl_3_appropriate VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_3_ap_date VARCHAR(8) NOT NULL, "
        stQuery &= " hdl_3_ap_value1 DOUBLE NOT NULL, "
        stQuery &= " hdl_3_ap_value2 DOUBLE NOT NULL, "
        stQuery &= " hdl_4_appropriate VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_4_ap_date VARCHAR(8) NOT NULL, "
        stQuery &= " hdl_4_ap_value1 DOUBLE NOT NULL, "
        stQuery &= " hdl_4_ap_value2 DOUBLE NOT NULL, "
        stQuery &= " hdl_5_appropriate VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_5_ap_date VARCHAR(8) NOT NULL, "
        stQuery &= " hdl_5_ap_value1 DOUBLE NOT NULL, "
        stQuery &= " hdl_5_ap_value2 DOUBLE NOT NULL, "
        stQuery &= " hdl_6_appropriate VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_6_ap_date VARCHAR(8) NOT NULL, "
        stQuery &= " hdl_6_ap_value1 DOUBLE NOT NULL, "
        stQuery &= " hdl_6_ap_value2 DOUBLE NOT NULL, "
        ' Each slot has three vas pairs, hdl_N_vas_k and hdl_N_vas_k_1 for k from 1 to 3; that is
        ' six one-character columns per slot and 36 in total.
        stQuery &= " hdl_1_vas_1 VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_1_vas_1_1 VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_1_vas_2 VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_1_vas_2_1 VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_1_vas_3 VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_1_vas_3_1 VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_2_vas_1 VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_2_vas_1_1 VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_2_vas_2 VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_2_vas_2_1 VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_2_vas_3 VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_2_vas_3_1 VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_3_vas_1 VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_3_vas_1_1 VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_3_vas_2 VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_3_vas_2_1 VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_3_vas_3 VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_3_vas_3_1 VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_4_vas_1 VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_4_vas_1_1 VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_4_vas_2 VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_4_vas_2_1 VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_4_vas_3 VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_4_vas_3_1 VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_5_vas_1 VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_5_vas_1_1 VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_5_vas_2 VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_5_vas_2_1 VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_5_vas_3 VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_5_vas_3_1 VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_6_vas_1 VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_6_vas_1_1 VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_6_vas_2 VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_6_vas_2_1 VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_6_vas_3 VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_6_vas_3_1 VARCHAR(1) NOT NULL, "
        ' hdl_N_hb keeps a flag, a date and a DOUBLE value per slot. Most lab items that follow
        ' keep only a flag per slot, except alb and cre, which also have a value, and cap.
        stQuery &= " hdl_1_hb VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_1_hb_date VARCHAR(8) NOT NULL, "
        stQuery &= " hdl_1_hb_value DOUBLE NOT NULL, "
        stQuery &= " hdl_2_hb VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_2_hb_date VARCHAR(8) NOT NULL, "
        stQuery &= " hdl_2_hb_value DOUBLE NOT NULL, "
        stQuery &= " hdl_3_hb VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_3_hb_date VARCHAR(8) NOT NULL, "
        stQuery &= " hdl_3_hb_value DOUBLE NOT NULL, "
        stQuery &= " hdl_4_hb VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_4_hb_date VARCHAR(8) NOT NULL, "
        stQuery &= " hdl_4_hb_value DOUBLE NOT NULL, "
        stQuery &= " hdl_5_hb VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_5_hb_date VARCHAR(8) NOT NULL, "
        stQuery &= " hdl_5_hb_value DOUBLE NOT NULL, "
        stQuery &= " hdl_6_hb VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_6_hb_date VARCHAR(8) NOT NULL, "
        stQuery &= " hdl_6_hb_value DOUBLE NOT NULL, "
        ' plt, tp, glu, bun, ua, na, k, tibc, fe, ferritin, pth, hba1c and chestpa each store a
        ' single VARCHAR(1) per slot with no value column.
        stQuery &= " hdl_1_plt VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_2_plt VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_3_plt VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_4_plt VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_5_plt VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_6_plt VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_1_tp VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_2_tp VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_3_tp VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_4_tp VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_5_tp VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_6_tp VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_1_alb VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_1_alb_value DOUBLE NOT NULL, "
        stQuery &= " hdl_2_alb VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_2_alb_value DOUBLE NOT NULL, "
        stQuery &= " hdl_3_alb VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_3_alb_value DOUBLE NOT NULL, "
        stQuery &= " hdl_4_alb VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_4_alb_value DOUBLE NOT NULL, "
        stQuery &= " hdl_5_alb VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_5_alb_value DOUBLE NOT NULL, "
        stQuery &= " hdl_6_alb VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_6_alb_value DOUBLE NOT NULL, "
        stQuery &= " hdl_1_glu VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_2_glu VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_3_glu VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_4_glu VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_5_glu VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_6_glu VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_1_bun VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_2_bun VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_3_bun VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_4_bun VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_5_bun VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_6_bun VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_1_cre VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_1_cre_value DOUBLE NOT NULL, "
        stQuery &= " hdl_2_cre VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_2_cre_value DOUBLE NOT NULL, "
        stQuery &= " hdl_3_cre VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_3_cre_value DOUBLE NOT NULL, "
        stQuery &= " hdl_4_cre VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_4_cre_value DOUBLE NOT NULL, "
        stQuery &= " hdl_5_cre VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_5_cre_value DOUBLE NOT NULL, "
        stQuery &= " hdl_6_cre VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_6_cre_value DOUBLE NOT NULL, "
        stQuery &= " hdl_1_ua VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_2_ua VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_3_ua VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_4_ua VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_5_ua VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_6_ua VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_1_na VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_2_na VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_3_na VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_4_na VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_5_na VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_6_na VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_1_k VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_2_k VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_3_k VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_4_k VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_5_k VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_6_k VARCHAR(1) NOT NULL, "
        ' hdl_N_cap is the widest per-slot group, with five columns: one flag, separate ca and p
        ' dates, and separate ca and p DOUBLE values.
        stQuery &= " hdl_1_cap VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_1_ca_date VARCHAR(8) NOT NULL, "
        stQuery &= " hdl_1_p_date VARCHAR(8) NOT NULL, "
        stQuery &= " hdl_1_ca_value DOUBLE NOT NULL, "
        stQuery &= " hdl_1_p_value DOUBLE NOT NULL, "
        stQuery &= " hdl_2_cap VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_2_ca_date VARCHAR(8) NOT NULL, "
        stQuery &= " hdl_2_p_date VARCHAR(8) NOT NULL, "
        stQuery &= " hdl_2_ca_value DOUBLE NOT NULL, "
        stQuery &= " hdl_2_p_value DOUBLE NOT NULL, "
        stQuery &= " hdl_3_cap VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_3_ca_date VARCHAR(8) NOT NULL, "
        stQuery &= " hdl_3_p_date VARCHAR(8) NOT NULL, "
        stQuery &= " hdl_3_ca_value DOUBLE NOT NULL, "
        stQuery &= " hdl_3_p_value DOUBLE NOT NULL, "
        stQuery &= " hdl_4_cap VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_4_ca_date VARCHAR(8) NOT NULL, "
        stQuery &= " hdl_4_p_date VARCHAR(8) NOT NULL, "
        stQuery &= " hdl_4_ca_value DOUBLE NOT NULL, "
        stQuery &= " hdl_4_p_value DOUBLE NOT NULL, "
        stQuery &= " hdl_5_cap VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_5_ca_date VARCHAR(8) NOT NULL, "
        stQuery &= " hdl_5_p_date VARCHAR(8) NOT NULL, "
        stQuery &= " hdl_5_ca_value DOUBLE NOT NULL, "
        stQuery &= " hdl_5_p_value DOUBLE NOT NULL, "
        stQuery &= " hdl_6_cap VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_6_ca_date VARCHAR(8) NOT NULL, "
        stQuery &= " hdl_6_p_date VARCHAR(8) NOT NULL, "
        stQuery &= " hdl_6_ca_value DOUBLE NOT NULL, "
        stQuery &= " hdl_6_p_value DOUBLE NOT NULL, "
        stQuery &= " hdl_1_tibc VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_2_tibc VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_3_tibc VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_4_tibc VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_5_tibc VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_6_tibc VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_1_fe VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_2_fe VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_3_fe VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_4_fe VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_5_fe VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_6_fe VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_1_ferritin VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_2_ferritin VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_3_ferritin VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_4_ferritin VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_5_ferritin VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_6_ferritin VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_1_pth VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_2_pth VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_3_pth VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_4_pth VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_5_pth VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_6_pth VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_1_hba1c VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_2_hba1c VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_3_hba1c VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_4_hba1c VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_5_hba1c VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_6_hba1c VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_1_chestpa VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_2_chestpa VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_3_chestpa VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_4_chestpa VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_5_chestpa VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_6_chestpa VARCHAR(1) NOT NULL, "
        ' These four flag-and-month pairs are not repeated per slot, and their month columns are
        ' VARCHAR(12), not the VARCHAR(8) used for the *_date columns.
        stQuery &= " hdl_hbsag VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_hbsag_month VARCHAR(12) NOT NULL, "
        stQuery &= " hdl_hbsab VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_hbsab_month VARCHAR(12) NOT NULL, "
        stQuery &= " hdl_hcvab VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_hcvab_month VARCHAR(12) NOT NULL, "
        stQuery &= " hdl_ekg VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_ekg_month VARCHAR(12) NOT NULL, "
        stQuery &= " hdl_1_hdrug VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_1_hdrug_date VARCHAR(8) NOT NULL, "
        stQuery &= " hdl_2_hdrug VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_2_hdrug_date VARCHAR(8) NOT NULL, "
        stQuery &= " hdl_3_hdrug VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_3_hdrug_date VARCHAR(8) NOT NULL, "
        stQuery &= " hdl_4_hdrug VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_4_hdrug_date VARCHAR(8) NOT NULL, "
        stQuery &= " hdl_5_hdrug VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_5_hdrug_date VARCHAR(8) NOT NULL, "
        stQuery &= " hdl_6_hdrug VARCHAR(1) NOT NULL, "
        stQuery &= " hdl_6_hdrug_date VARCHAR(8) NOT NULL, "
        ' hdl_count is INTEGER, while hdl_lab_satisfy is DOUBLE and so can hold a fractional
        ' figure, unlike the one-character *_satisfy flags below.
        stQuery &= " hdl_count INTEGER NOT NULL, "
        stQuery &= " hdl_lab_satisfy DOUBLE NOT NULL, "
        ' The six columns from hdl_ap_satisfy through hdl_dc are the only ones in this table with
        ' a DEFAULT clause ('0'), so an insert may leave them out.
        stQuery &= " hdl_ap_satisfy VARCHAR(1) NOT NULL DEFAULT '0', "
        stQuery &= " hdl_cap_satisfy VARCHAR(1) NOT NULL DEFAULT '0', "
        stQuery &= " hdl_lab_implement VARCHAR(1) NOT NULL DEFAULT '0', "
        stQuery &= " hdl_hb_satisfy VARCHAR(1) NOT NULL DEFAULT '0', "
        stQuery &= " hdl_hdrug_satisfy VARCHAR(1) NOT NULL DEFAULT '0', "
        stQuery &= " hdl_dc VARCHAR(1) NOT NULL DEFAULT '0', "
        stQuery &= " hdl_inuser VARCHAR(20) NOT NULL, "
        stQuery &= " hdl_upuser VARCHAR(20) NOT NULL, "
        stQuery &= " hdl_dcuser VARCHAR(20) NOT NULL, "
        ' The audit timestamps hdl_indate, hdl_update and hdl_dcdate are VARCHAR(20) text, so
        ' ordering on them is by string.
        stQuery &= " hdl_indate VARCHAR(20) NOT NULL, "
        stQuery &= " hdl_update VARCHAR(20) NOT NULL, "
        stQuery &= " hdl_dcdate VARCHAR(20) NOT NULL, "
        stQuery &= " hdl_etc1 VARCHAR(60) NOT NULL, "
        stQuery &= " hdl_etc2 VARCHAR(60) NOT NULL, "
        stQuery &= " hdl_etc3 VARCHAR(60) NOT NULL, "
        stQuery &= " hdl_etc4 VARCHAR(60) NOT NULL, "
        stQuery &= " hdl_etc5 VARCHAR(60) NOT NULL, "
        ' The final two parentheses below close the INDEX column list and then the CREATE TABLE
        ' column list.
        stQuery &= " PRIMARY KEY ( hdl_auto ), "
        ' hdindex01 is not unique, so several rows may share the same hdl_saup, hdl_year,
        ' hdl_weibgu and hdl_chart and differ only in hdl_auto.
        stQuery &= " INDEX hdindex01 ( hdl_saup, hdl_year, hdl_weibgu, hdl_chart ) ) "

        ' The statement goes to _dbEngineService only when WSREC.DBEtc is "4"; it is executed
        ' below in every case.
        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(stQuery)

        ' Because stQuery is not changed after the hand-off, the engine service receives exactly
        ' the text that runs here.
        Call DB_EXECUTE(myCon, stQuery, dbName)
    End Sub

    ''' <summary>
    ''' Creates tbName with the composite primary key (hdb_saup, hdb_year, hdb_gubun, hdb_code). An
    ''' insert that repeats all four values fails as a duplicate, while rows that differ in one of
    ''' them, such as the same hdb_code under another hdb_year, can coexist. The _dataTable guard is
    ''' the same as in the method above.
    ''' </summary>
    Private Sub HemoDialysisBaseCreate(myCon As MySql.Data.MySqlClient.MySqlConnection,
                                       dbName As String, tbName As String)
        Dim stQuery As String = ""
        If _dataTable Is Nothing = True Then Exit Sub
        If _dataTable.Select($"데이터베이스 = '{dbName}' AND 테이블명 = '{tbName}'").Length > 0 Then
            Exit Sub
        End If

        stQuery = " CREATE TABLE " & tbName & "("
        stQuery &= " hdb_saup VARCHAR(2) NOT NULL, "
        stQuery &= " hdb_year VARCHAR(4) NOT NULL, "
        stQuery &= " hdb_gubun VARCHAR(1) NOT NULL, "
        stQuery &= " hdb_code VARCHAR(20) NOT NULL, "
        stQuery &= " hdb_name VARCHAR(50) NOT NULL, "
        stQuery &= " hdb_day DOUBLE NOT NULL, "
        stQuery &= " hdb_workday DOUBLE NOT NULL, "
        ' hdb_only defaults to '0', but hdb_onlyday next to it has no DEFAULT clause.
        stQuery &= " hdb_only VARCHAR(1) NOT NULL DEFAULT '0', "
        stQuery &= " hdb_onlyday DOUBLE NOT NULL, "
        ' Unlike the hdl_etc columns, the five hdb_etc columns are nullable and default to the
        ' empty string.
        stQuery &= " hdb_etc1 VARCHAR(60) DEFAULT '', "
        stQuery &= " hdb_etc2 VARCHAR(60) DEFAULT '', "
        stQuery &= " hdb_etc3 VARCHAR(60) DEFAULT '', "
        stQuery &= " hdb_etc4 VARCHAR(60) DEFAULT '', "
        stQuery &= " hdb_etc5 VARCHAR(60) DEFAULT '', "
        stQuery &= " PRIMARY KEY ( hdb_saup, hdb_year, hdb_gubun, hdb_code )) "

        ' As in the method above, the engine service receives the statement only when WSREC.DBEtc
        ' is "4".
        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(stQuery)

        Call DB_EXECUTE(myCon, stQuery, dbName)
    End Sub

    ''' <summary>
    ''' The existence check uses tbName, but the CREATE text below names database_intrfc_work_tbl
    ''' literally, so the check and the created table agree only when tbName is that same name.
    ''' </summary>
    Private Sub DatabaseIntrfcWorkTblCreate(myCon As MySql.Data.MySqlClient.MySqlConnection,
                                       dbName As String, tbName As String)
        Dim stQuery As String = ""
        If _dataTable Is Nothing = True Then Exit Sub
        If _dataTable.Select($"데이터베이스 = '{dbName}' AND 테이블명 = '{tbName}'").Length > 0 Then
            Exit Sub
        End If

        ' INTRFC_SEQ is filled by AUTO_INCREMENT. DATABASE_INTRFC_WORK_TBL_IDX1 serves lookups by
        ' INTRFC_ID alone or by INTRFC_ID with TRNSC_STT. TRNSC_STT starts at 'N' and
        ' TRNSC_RETRY_CO at 0 when an insert omits them. APP_REGIST_DT and TRNSC_PROCESS_DT are
        ' NOT NULL and have no DEFAULT in this text.
        stQuery = "
CREATE TABLE database_intrfc_work_tbl (
  INTRFC_SEQ BIGINT(20) UNSIGNED NOT NULL AUTO_INCREMENT COMMENT '인터페이스 시퀀스',
  INTRFC_ID VARCHAR(50) NOT NULL COMMENT '인터페이스 아이디',
  SQL_PARAMTR VARCHAR(2000) DEFAULT NULL COMMENT 'SQL 파라미터',
  APP_REGIST_DT TIMESTAMP(3) NOT NULL COMMENT '시스템 등록일시',
  TRNSC_ID VARCHAR(50) DEFAULT NULL COMMENT '트랜잭션 아이디',
  TRNSC_STT CHAR(1) NOT NULL DEFAULT 'N' COMMENT '트랜잭션 상태',
  TRNSC_RETRY_CO DECIMAL(10,0) NOT NULL DEFAULT 0 COMMENT '트랜잭션 재처리 횟수',
  TRNSC_ERROR_MSSAGE VARCHAR(4000) DEFAULT NULL COMMENT '트랜잭션 오류 메세지',
  TRNSC_PROCESS_DT TIMESTAMP(3) NOT NULL  COMMENT '트랜잭션 처리 일시',
  PRIMARY KEY (INTRFC_SEQ),
  KEY DATABASE_INTRFC_WORK_TBL_IDX1 (INTRFC_ID,TRNSC_STT)
) "
        ' This hand-off does not depend on WSREC.DBEtc, and it happens before the table COMMENT is
        ' appended, so the service receives the statement without that clause.
        _dbEngineService.AppendEngineQuery(stQuery)

        ' Only the executed statement carries the table COMMENT and the trailing semicolon.
        stQuery &= " COMMENT ='DB 인터페이스 작업 테이블'; "

        Call DB_EXECUTE(myCon, stQuery, dbName)
    End Sub

    ''' <summary>
    ''' Creates tbName keyed by (vv_schema, vv_name). When _dataTable already lists the table, it is
    ''' altered in place instead, adding vv_subversion only if FieldExist reports the column absent,
    ''' so tables created before that column existed also get it.
    ''' </summary>
    Private Sub ViewVersionCreate(myCon As MySql.Data.MySqlClient.MySqlConnection,
                                  dbName As String, tbName As String)
        Dim stQuery As String = ""
        If _dataTable Is Nothing = True Then Exit Sub
        If _dataTable.Select($"데이터베이스 = '{dbName}' AND 테이블명 = '{tbName}'").Length > 0 Then
            ' The ALTER places vv_subversion after vv_version, the same position it has in the
            ' CREATE below. It is executed directly and never passed to _dbEngineService.
            If FieldExist(dbName, tbName, "vv_subversion") = False Then
                stQuery = $"
ALTER TABLE {tbName}
ADD COLUMN vv_subversion VARCHAR(20) NOT NULL AFTER vv_version "

                Call DB_EXECUTE(myCon, stQuery, dbName)
            End If

            ' An existing table never reaches the CREATE, whether or not a column was added.
            Exit Sub
        End If

        ' Backquotes around tbName and each column name keep identifiers intact even when they
        ' match a reserved word.
        stQuery = $"
CREATE TABLE `{tbName}` (
  `vv_schema` varchar(20) NOT NULL,
  `vv_name` varchar(50) NOT NULL,
  `vv_version` int(11) NOT NULL,
  `vv_subversion` VARCHAR(20) NOT NULL,
  `vv_state` varchar(1) NOT NULL,
  PRIMARY KEY (`vv_schema`,`vv_name`)
) "

        ' Passed to _dbEngineService on every call, without the WSREC.DBEtc check used by the hdl
        ' and hdb methods.
        _dbEngineService.AppendEngineQuery(stQuery)

        Call DB_EXECUTE(myCon, stQuery, dbName)
    End Sub

    ''' <summary>
    ''' Builds a CommonLog for dbName and gives CheckTableStructure, with Nothing as its third
    ''' argument, a lambda that runs DoTnoteCreateWorkScript with that same instance. This method
    ''' does not create the table itself; CheckTableStructure decides when the action runs.
    ''' </summary>
    Private Sub TnoteCreate(myCon As MySql.Data.MySqlClient.MySqlConnection,
                            dbName As String, tbName As String)

        ' One CommonLog is made per call and captured by the lambda, so the id and primary-key
        ' fragments come from the instance built for this dbName.
        Dim cLog = New CommonLog(dbName)

        Call CheckTableStructure(dbName, tbName, Nothing, Sub() DoTnoteCreateWorkScript(myCon, dbName, tbName, cLog))

    End Sub

    ''' <summary>
    ''' The create action for tnote and tnoteitem: the id column (with the log columns in a log
    ''' database) and its primary key.
    ''' </summary>
    Private Sub DoTnoteCreateWorkScript(myCon As MySql.Data.MySqlClient.MySqlConnection,
                                        dbName As String, tbName As String, cLog As CommonLog)
        ' The column list is cLog.GetIdQuery() followed by cLog.GetPkQuery(True), joined only by a
        ' space, so any separator between the columns and the key has to come from those returned
        ' strings.
        Dim stQuery As String = $"CREATE TABLE `{tbName}` ( {cLog.GetIdQuery()} {cLog.GetPkQuery(True)} ) "

        ' The engine service receives the statement only when WSREC.DBEtc is "4", the same
        ' condition used by the hdl and hdb table methods.
        If WSREC.DBEtc = "4" Then _dbEngineService.AppendEngineQuery(stQuery)

        Call DB_EXECUTE(myCon, stQuery, dbName)
    End Sub

End Class
