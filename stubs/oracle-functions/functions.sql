-- Stand-ins for the Oracle SQL functions that the programs' Oracle SQL calls and MariaDB 10.11 in
-- sql_mode=ORACLE lacks (loaded into each schema by scripts/db.sh). NVL, NVL2, DECODE, SUBSTR,
-- INSTR, LENGTH, CHR, SYSDATE, ROWNUM, '||', MINUS and TO_CHAR(date, format) are MariaDB's own.
DELIMITER $$

-- TO_NUMBER(text): the number the text holds; NULL for NULL or blank text (Oracle's '' is NULL).
CREATE OR REPLACE FUNCTION TO_NUMBER(v VARCHAR2) RETURN DOUBLE DETERMINISTIC AS
BEGIN
  IF v IS NULL OR TRIM(v) = '' THEN
    RETURN NULL;
  END IF;
  RETURN CAST(TRIM(v) AS DOUBLE);
END;
$$

-- TO_CHAR(value) with no format: MariaDB's TO_CHAR takes only dates and text, so the Oracle client
-- stand-ins call this one for TO_CHAR with a single argument. Numbers come as plain digits.
CREATE OR REPLACE FUNCTION ORA_TO_CHAR(v VARCHAR2) RETURN VARCHAR2 DETERMINISTIC AS
  s VARCHAR2(100);
BEGIN
  IF v REGEXP '^-?[0-9]+(\\.[0-9]+)?e[-+]?[0-9]+$' THEN
    s := CAST(CAST(v AS DOUBLE) AS DECIMAL(65,10));
    IF INSTR(s, '.') > 0 THEN
      s := TRIM(TRAILING '.' FROM TRIM(TRAILING '0' FROM s));
    END IF;
    RETURN s;
  END IF;
  RETURN v;
END;
$$

DELIMITER ;
