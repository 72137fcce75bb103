-- The service's own logs.

-- PROCEDURE SmartService_InserLogRequest
INSERT INTO smartservice_log (Fund, Request, Response, ReqSlno, ReqRes, Response_Flag, Appno, Refno, Remarks)
VALUES (@Fund, @Request, @Response, @ReqSlno, @ReqRes, @Response_Flag, @Appno, @Refno, @Remarks);
SELECT last_insert_rowid() AS KMR_Slno;

-- PROCEDURE ktrack_InsertApiErrorLog
INSERT INTO api_error_log (ErrorRef, ErrorIn, ErrorDate, ErrorDesc, OtherInfo, ParameterInfo, ModuleName)
VALUES (@ErrorRef, @ErrorIn, @ErrorDate, @ErrorDesc, @OtherInfo, @ParameterInfo, @ModuleName);
