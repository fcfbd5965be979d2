-- 003_W3VK, FrmFindConfirm: the global search of supporting-documents drafts.
DELIMITER //

-- Draft lines of the bank's clients in the user's client set (NSET; empty = all) that match every given field (a NULL
-- field is not searched; dates from/to). SPR_ID is the draft's SPR_ID_PROJECT: the caller selects it in the list of
-- drafts (aSPR_ID), then the line NPP in the grid.
DROP PROCEDURE IF EXISTS SPR_CONFIRM_FIND //
CREATE PROCEDURE SPR_CONFIRM_FIND(IN p_BANK_ID INT, IN p_N_GTD VARCHAR(100), IN p_KODD VARCHAR(2), IN p_VALK VARCHAR(3),
    IN p_SUMK DECIMAL(18,2), IN p_VALP VARCHAR(3), IN p_SUMP DECIMAL(18,2), IN p_D_DOC_BEG DATE, IN p_D_DOC_END DATE,
    IN p_NSET VARCHAR(50))
BEGIN
    SELECT H.RESIDENT_ID, H.PS_ID, H.SPR_ID_PROJECT AS SPR_ID, L.NPP
      FROM W3_SPR_CONFIRM_PROJECT H
      JOIN W3_SPR_CONFIRM_PROJECT_STR L ON L.SPR_ID_PROJECT = H.SPR_ID_PROJECT
      JOIN RESIDENTS R ON R.BANK_ID = H.BANK_ID AND R.RESIDENT_ID = H.RESIDENT_ID
     WHERE H.BANK_ID = p_BANK_ID AND (IFNULL(p_NSET, '') = '' OR R.NSET = p_NSET)
       AND (p_N_GTD IS NULL OR L.N_GTD = p_N_GTD) AND (p_KODD IS NULL OR L.KODD = p_KODD)
       AND (p_VALK IS NULL OR L.VALK = p_VALK) AND (p_SUMK IS NULL OR L.SUMK = p_SUMK)
       AND (p_VALP IS NULL OR L.VALP = p_VALP) AND (p_SUMP IS NULL OR L.SUMP = p_SUMP)
       AND (p_D_DOC_BEG IS NULL OR L.D_DOC >= p_D_DOC_BEG) AND (p_D_DOC_END IS NULL OR L.D_DOC <= p_D_DOC_END)
     ORDER BY R.NAMER, H.RESIDENT_ID, H.SPR_ID_PROJECT, L.NPP;
END //

DELIMITER ;
