-- The latest priced stock movement of @STKKOD up to @SONTARIH: one row (STKHARTAR, STKHARFIYAT), or none.
-- @TIPLER, @GCFLAGLIST and @KAYNAKLAR are comma lists of STKHARTIPI, STKHARGCFLAG and STKHARKAYNAK
-- values; an empty list does not filter. @OPERASYON is an operation short code (TURTROTA.URTROTAKISAKOD),
-- which outsourced-work movements carry in STKHAROZKOD; empty does not filter. Rows without a price
-- (STKHARFIYAT = 0) say nothing about cost and are skipped. The newest date wins, then the higher
-- voucher and line number.
CREATE PROCEDURE STOKMALIYETGETIR
    @STKKOD nvarchar(50),
    @TIPLER nvarchar(max) = '',
    @GCFLAGLIST nvarchar(max) = '',
    @KAYNAKLAR nvarchar(max) = '',
    @OPERASYON nvarchar(100) = '',
    @SONTARIH datetime = NULL
AS
BEGIN
    SET NOCOUNT ON;
    SET @TIPLER = ',' + REPLACE(ISNULL(@TIPLER, ''), ' ', '') + ',';
    SET @GCFLAGLIST = ',' + REPLACE(ISNULL(@GCFLAGLIST, ''), ' ', '') + ',';
    SET @KAYNAKLAR = ',' + REPLACE(ISNULL(@KAYNAKLAR, ''), ' ', '') + ',';

    SELECT TOP 1 H.STKHARTAR, H.STKHARFIYAT
    FROM STKHAR H WITH (NOLOCK)
    WHERE H.STKHARSTKKOD = @STKKOD
      AND H.STKHARTAR <= ISNULL(@SONTARIH, GETDATE())
      AND H.STKHARFIYAT <> 0
      AND (@TIPLER = ',,' OR CHARINDEX(',' + CAST(H.STKHARTIPI AS varchar(10)) + ',', @TIPLER) > 0)
      AND (@GCFLAGLIST = ',,' OR CHARINDEX(',' + CAST(H.STKHARGCFLAG AS varchar(10)) + ',', @GCFLAGLIST) > 0)
      AND (@KAYNAKLAR = ',,' OR CHARINDEX(',' + CAST(H.STKHARKAYNAK AS varchar(10)) + ',', @KAYNAKLAR) > 0)
      AND (ISNULL(@OPERASYON, '') = '' OR H.STKHAROZKOD = @OPERASYON)
    ORDER BY H.STKHARTAR DESC, H.STKHARREFNO DESC, H.STKHARSIRANO DESC;
END
GO
