-- rculog.DeleteOldRecords(): called by RCU_Logviewer.CellMysqlFunction at the daily cleanup.
-- Deletes the rows of TBL_Rcu_Log stored more than 10 days ago; TimeSpan holds the insert time in
-- seconds since 1970 (LogParsing.InsertDictionary).
DROP PROCEDURE IF EXISTS rculog.DeleteOldRecords;
DELIMITER //
CREATE PROCEDURE rculog.DeleteOldRecords()
BEGIN
    DELETE FROM rculog.TBL_Rcu_Log WHERE CAST(`TimeSpan` AS UNSIGNED) < UNIX_TIMESTAMP() - 10 * 86400;
END //
DELIMITER ;
