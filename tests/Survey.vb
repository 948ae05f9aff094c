''' <summary>
''' Standard survey tables in the stand-in's format (the field lists of check 1), and rows for them.
''' </summary>
Module Survey
    ''' <summary>
    ''' Check 1 finds no wrong field in a table built from this list and counts 39 fields for
    ''' YS_PIPE, so adding or dropping a column here changes that asserted count.
    ''' </summary>
    Const PipeFields As String = "PRJ_NO TEXT(10),PRJ_NAME TEXT(50),LNO TEXT(23),S_POINT TEXT(18),E_POINT TEXT(18),SEWAGESYSTEM_ID TEXT(11),STORMSYSTEM_ID TEXT(11),TYPE TEXT(4),CODE TEXT(6),MATERIAL TEXT(20),SHAPETYPE TEXT(10),PSIZE TEXT(20),FLOWDIR TEXT(1),EMBED TEXT(8),INTERFACE TEXT(20),ADDRESS TEXT(80),DATASOURCE TEXT(1),SUNIT TEXT(50),STATUS TEXT(1),ENAME TEXT(50),DESIGN_DEPT TEXT(50),CONSTER_DEPT TEXT(50),BELONG TEXT(50),OPERATOR TEXT(50),NOTE TEXT(100),GRADE INT,PRESSURE_TYPE INT,INVERT_SILPHON INT,SERVICELIFE INT,PLAN INT,PIPE_TYPE INT,S_DEEP DOUBLE,IN_ELEV DOUBLE,E_DEEP DOUBLE,OUT_ELEV DOUBLE,PIPELENGTH DOUBLE,SDATE DATETIME,UPDATETIME DATETIME,MDATE DATETIME"
    ''' <summary>
    ''' SurveyDb builds WS_MANHOLE by text replacement on this list. The substrings "EXP_NO
    ''' TEXT(18)", "WELLDEEP DOUBLE" and "MDATE DATETIME" must stay exactly as written, or the
    ''' replacements change nothing and check 1's three expected findings for that table vanish.
    ''' </summary>
    Const ManholeFields As String = "PRJ_NO TEXT(10),PRJ_NAME TEXT(50),MAPCODE TEXT(11),EXP_NO TEXT(18),SEWAGESYSTEM_ID TEXT(11),STORMSYSTEM_ID TEXT(11),TYPE TEXT(4),OFFSET TEXT(18),CODE TEXT(6),MODEL TEXT(20),WELLSHAPE TEXT(8),WELLSIZE TEXT(20),WELLMATERIAL TEXT(10),ADDRESS TEXT(80),DATASOURCE TEXT(1),VISIBILITY TEXT(4),SUNIT TEXT(50),STATUS TEXT(1),ENAME TEXT(50),DESIGN_DEPT TEXT(50),CONSTER_DEPT TEXT(50),BELONG TEXT(50),OPERATOR TEXT(50),NOTE TEXT(100),WELLPIPES INT,POINTPOSITION INT,MANHOLE_TYPE INT,X DOUBLE,Y DOUBLE,HIGH DOUBLE,WELLDEEP DOUBLE,ROTATION DOUBLE,WATERDEEP DOUBLE,MUDDEEP DOUBLE,SDATE DATETIME,UPDATETIME DATETIME,MDATE DATETIME"

    ''' <summary>
    ''' These 38 columns give the count that check 1 reports for YS_OUTFALL.
    ''' </summary>
    Const OutfallFields As String = "PRJ_NO TEXT(10),PRJ_NAME TEXT(50),MAPCODE TEXT(11),EXP_NO TEXT(18),SEWAGESYSTEM_ID TEXT(11),STORMSYSTEM_ID TEXT(11),TYPE TEXT(4),OUTFALLSHAPE TEXT(10),OFFSET TEXT(18),CODE TEXT(6),FLAP_MATERAIL TEXT(10),RECEIVEWATER TEXT(20),ADDRESS TEXT(80),DATASOURCE TEXT(1),VISIBILITY TEXT(4),SUNIT TEXT(50),STATUS TEXT(1),ENAME TEXT(50),DESIGN_DEPT TEXT(50),CONSTER_DEPT TEXT(50),BELONG TEXT(50),OPERATOR TEXT(50),NOTE TEXT(100),OUTFALLTYPE INT,POINTPOSITION INT,OUTFALL_TYPE INT,FLAP INT,X DOUBLE,Y DOUBLE,HIGH DOUBLE,BOTTOM_ELEV DOUBLE,ROTATION DOUBLE,FLAP_DIAMETER DOUBLE,FLAP_TOPELE DOUBLE,FLAP_BOTELE DOUBLE,SDATE DATETIME,UPDATETIME DATETIME,MDATE DATETIME"

    ''' <summary>
    ''' Name is pasted in unquoted, so it must be a plain identifier.
    ''' </summary>
    Function PipeTable(ByVal Name As String) As String
        Return "Create Table " & Name & " (" & PipeFields & ")"
    End Function

    Function ManholeTable(ByVal Name As String) As String
        Return "Create Table " & Name & " (" & ManholeFields & ")"
    End Function

    ''' <summary>An Insert of the given columns, the values in SQL as written.</summary>
    Function Row(ByVal Table As String, ByVal Columns As String, ByVal Values As String) As String
        ' Columns and values are concatenated verbatim, so text values carry their own single
        ' quotes and NULL is written as a bare word. Columns left out of the list stay empty, and
        ' check 2 reports those empty columns.
        Return "Insert Into " & Table & " (" & Columns & ") Values (" & Values & ")"
    End Function

    ''' <summary>
    ''' A survey with one finding of each check beside records that pass: M1-M2-M3 joined by
    ''' pipes, M4 isolated with a bad code, M2 entered twice, P1 entered twice.
    ''' </summary>
    Function SurveyDb() As String
        ' Each manhole row supplies eight values in this order.
        Const Points As String = "EXP_NO,X,Y,HIGH,CODE,WELLSHAPE,STORMSYSTEM_ID,PRJ_NO"
        ' Each pipe row supplies ten values in this order.
        Const Pipes As String = "LNO,PIPELENGTH,IN_ELEV,OUT_ELEV,S_DEEP,E_DEEP,CODE,GRADE,STORMSYSTEM_ID,PRJ_NO"
        ' Worked counts that the checks rely on: YS_MANHOLE gets five rows with M2 twice, which
        ' gives duplicates 2 of 5 (40%) and one bad point 1 of 5 (20%). YS_PIPE gets four rows
        ' with the first pipe twice, which gives duplicates 2 of 4 (50%). The third pipe has a
        ' NULL PRJ_NO, grade 7 and code 040200. WS_MANHOLE gets the widened EXP_NO, a text
        ' WELLDEEP and an extra FOO, and its 'Z9' zone fails check 10 in 1 of 2 rows (50%). NOTES
        ' has no standard counterpart. The single YS_OUTFALL row sets only two columns.
        Return NewDb("survey", PipeTable("YS_PIPE"), ManholeTable("YS_MANHOLE"),
            ManholeTable("WS_MANHOLE").Replace("EXP_NO TEXT(18)", "EXP_NO TEXT(20)").Replace("WELLDEEP DOUBLE", "WELLDEEP TEXT(10)").Replace("MDATE DATETIME", "MDATE DATETIME,FOO INT"),
            "Create Table YS_OUTFALL (" & OutfallFields & ")", "Create Table YS_CONDUIT (LNO TEXT(23),PIPELENGTH DOUBLE,IN_ELEV DOUBLE,OUT_ELEV DOUBLE)",
            "Create Table NOTES (NOTE TEXT(100))",
            Row("YS_OUTFALL", "EXP_NO,PRJ_NO", "'YS2026030010000009','P1'"),
            Row("YS_CONDUIT", "LNO,PIPELENGTH,IN_ELEV,OUT_ELEV", "'YS202603001000000500006',80,9,8.9"),
            Row("YS_CONDUIT", "LNO,PIPELENGTH,IN_ELEV,OUT_ELEV", "'YS202603001000000600007',10,9,8.9"),
            Row("YS_MANHOLE", Points, "'YS2026030010000001',0,0,10,'040501','圆形','新陂头北分区','P1'"),
            Row("YS_MANHOLE", Points, "'YS2026030010000002',30,40,10,'040501','圆形','新陂头北分区','P1'"),
            Row("YS_MANHOLE", Points, "'YS2026030010000003',0,10,10,'040501','圆形','新陂头北分区','P1'"),
            Row("YS_MANHOLE", Points, "'YS1999990990000004',5,5,10,'040200','三角形','无名分区','P1'"),
            Row("YS_MANHOLE", Points, "'YS2026030010000002',30,40,10,'040501','圆形','新陂头北分区','P1'"),
            Row("YS_PIPE", Pipes, "'YS202603001000000100002',50,9,8.5,1,1.5,'040000',1,'新陂头北分区','P1'"),
            Row("YS_PIPE", Pipes, "'YS202603001000000100003',12,8,9,2,1.2,'040000',1,'新陂头北分区','P1'"),
            Row("YS_PIPE", Pipes, "'YS202603001000000300002',0.5,8.8,8.6,1.2,1.4,'040200',7,'无名分区',NULL"),
            Row("YS_PIPE", Pipes, "'YS202603001000000100002',50,9,8.5,1,1.5,'040000',1,'新陂头北分区','P1'"),
            Row("WS_MANHOLE", "EXP_NO,SEWAGESYSTEM_ID", "'WS2026030010000001','A0100000001'"),
            Row("WS_MANHOLE", "EXP_NO,SEWAGESYSTEM_ID", "'WS2026030010000002','Z9'"))
    End Function

    ''' <summary>
    ''' Codes and zones that are fragments of allowed entries or left empty, a river after a pipe
    ''' table, and point tables without Exp_No or zones.
    ''' </summary>
    Function FaultsDb() As String
        ' Only three columns are set, so the second manhole row's storm zone is NULL.
        Const Points As String = "EXP_NO,CODE,STORMSYSTEM_ID"
        ' YS_RIVER is created after YS_PIPE and uses different columns, so check 7 must read the
        ' river's own fields. YS_POINT and WS_POINT lack EXP_NO and zone columns, so the checks
        ' that reach them fail and must say so. The numbers 'YS20260' and 'YS2026' are prefixes of
        ' full-length numbers.
        Return NewDb("faults", ManholeTable("YS_MANHOLE"), PipeTable("YS_PIPE"), ManholeTable("WS_MANHOLE"),
            "Create Table YS_RIVER (LNO TEXT(23),GRADE INT,TYPE TEXT(4),FLOWDIR TEXT(1),INTERFACE TEXT(20),DATASOURCE TEXT(1),PLAN INT,STATUS TEXT(1))",
            "Create Table YS_POINT (PRJ_NO TEXT(10),CODE TEXT(6))", "Create Table WS_POINT (PRJ_NO TEXT(10))",
            Row("WS_POINT", "PRJ_NO", "'P1'"),
            Row("YS_MANHOLE", Points, "'YS2026030010000001','0405','北分区'"),
            Row("YS_MANHOLE", Points, "'YS20260','040501',NULL"),
            Row("YS_PIPE", "LNO,CODE", "'YS202603001000000100002','0400'"),
            Row("YS_PIPE", "LNO,CODE", "'YS2026','040000'"),
            Row("YS_RIVER", "LNO,GRADE", "'YS202603001000000200001',9"),
            Row("YS_POINT", "PRJ_NO,CODE", "'P1','999999'"),
            Row("WS_MANHOLE", "EXP_NO,SEWAGESYSTEM_ID", "'WS2026030010000001','A01'"),
            Row("WS_MANHOLE", "EXP_NO,SEWAGESYSTEM_ID", "'WS2026030010000009',NULL"))
    End Function
End Module
