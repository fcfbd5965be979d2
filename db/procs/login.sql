-- Site sign-in (001 main.aspx CheckExistUser): the web user whose name and password match.
DELIMITER //

-- One row (the client's profile: NAMER, OGRN, INN, previous D_LAST_LOGIN, BANK_ID, RESIDENT_ID) for a user
-- that is not blocked and whose working dates include today; no row otherwise. Records this sign-in.
DROP PROCEDURE IF EXISTS W3_LOGIN //
CREATE PROCEDURE W3_LOGIN(IN p_USER_ID VARCHAR(20), IN p_USER_PW VARCHAR(20))
BEGIN
    DECLARE v_W3_ID INT DEFAULT NULL;
    SELECT W3_ID INTO v_W3_ID FROM W3_USERS
     WHERE W3_USER_ID = p_USER_ID AND W3_USER_PW = p_USER_PW AND BLK_FLAG IS NULL
       AND (D_BEG IS NULL OR D_BEG <= CURDATE()) AND (D_END IS NULL OR D_END >= CURDATE())
     LIMIT 1;
    SELECT R.NAMER, R.OGRN, R.INN, U.D_LAST_LOGIN, U.BANK_ID, U.RESIDENT_ID, U.W3_ID, U.W3_USER_ID
      FROM W3_USERS U JOIN RESIDENTS R ON R.BANK_ID = U.BANK_ID AND R.RESIDENT_ID = U.RESIDENT_ID
     WHERE U.W3_ID = v_W3_ID;
    UPDATE W3_USERS SET D_LAST_LOGIN = NOW() WHERE W3_ID = v_W3_ID;
END //

DELIMITER ;
