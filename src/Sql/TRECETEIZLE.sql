-- The recipe tree of @RECKOD, one row per usage path. Level 1 is the recipe's own TURTRECDETAY rows
-- (PARENTID '0'); a row whose stock has an active recipe of its own (TURTRECKART.URTRECCALFLAG = 1) is
-- followed by that recipe's rows, one level down, with the row's ID as their PARENTID. The recipe's row
-- for its own stock (URTRECSTKKOD = URTRECKOD) is not opened again. ID is the path of URTRECDETID
-- values ('5/9/12'), so a part used in two places gives two rows. URTRECMIKTAR stays the quantity per
-- one unit of the parent, as the recipe holds it; URTRECTOPMIKTAR is the quantity per one unit of
-- @RECKOD along the path (level 1: URTRECMIKTAR; each next level: the parent's URTRECTOPMIKTAR times its
-- own URTRECMIKTAR). SEVIYE is the depth; expansion stops at 100 levels, so a recipe that contains
-- itself cannot loop.
CREATE FUNCTION TRECETEIZLE (@RECKOD varchar(100))
RETURNS TABLE
AS
RETURN
WITH Agac AS (
    SELECT CAST(CAST(D.URTRECDETID AS varchar(20)) AS varchar(64)) AS ID,
           CAST('0' AS varchar(64)) AS PARENTID,
           1 AS SEVIYE,
           D.URTRECKOD, D.URTRECSATIRTIP, D.URTRECSTKKOD, D.URTRECSTKCINS, D.URTRECSTKBRM, D.URTRECMIKTAR,
           D.URTRECOPR, D.URTRECOPRSURE, D.URTRECSETUPSURE, D.URTRECISTASYON,
           CAST(D.URTRECMIKTAR AS decimal(28,8)) AS URTRECTOPMIKTAR
    FROM TURTRECDETAY D
    WHERE D.URTRECKOD = @RECKOD

    UNION ALL

    SELECT CAST(A.ID + '/' + CAST(D.URTRECDETID AS varchar(20)) AS varchar(64)),
           A.ID,
           A.SEVIYE + 1,
           D.URTRECKOD, D.URTRECSATIRTIP, D.URTRECSTKKOD, D.URTRECSTKCINS, D.URTRECSTKBRM, D.URTRECMIKTAR,
           D.URTRECOPR, D.URTRECOPRSURE, D.URTRECSETUPSURE, D.URTRECISTASYON,
           CAST(A.URTRECTOPMIKTAR * D.URTRECMIKTAR AS decimal(28,8))
    FROM Agac A
    INNER JOIN TURTRECKART K ON K.URTRECKOD = A.URTRECSTKKOD AND K.URTRECCALFLAG = 1
    INNER JOIN TURTRECDETAY D ON D.URTRECKOD = K.URTRECKOD
    WHERE A.URTRECSTKKOD <> A.URTRECKOD
      AND A.SEVIYE < 100
)
SELECT ID, PARENTID, SEVIYE, URTRECKOD, URTRECSATIRTIP, URTRECSTKKOD, URTRECSTKCINS, URTRECSTKBRM, URTRECMIKTAR,
       URTRECOPR, URTRECOPRSURE, URTRECSETUPSURE, URTRECISTASYON, URTRECTOPMIKTAR
FROM Agac
GO
