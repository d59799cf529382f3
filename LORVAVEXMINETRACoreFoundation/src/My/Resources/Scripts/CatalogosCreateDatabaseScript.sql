-- The field catalogue "catalogos", shared by every project: eBook DataLayer CLS_MAESTRA.CreateTabEnc/CreateTabDet read
-- catalogos.dbo.dic_datos for the columns of a book's header and detail tables: the rows of the template
-- (id_ref = nom_tabla = template id), else the common rows (id_ref 200 header, 201 detail, nom_tabla 'Dic_datos').
-- tipo_col: N numeric, C/V char(tamano), I int, D datetime, R real. One batch.
CREATE TABLE dic_datos (
    Id        int IDENTITY(1,1) PRIMARY KEY,
    nom_col   nvarchar(128) NOT NULL,
    tipo_col  char(1) NOT NULL,
    tamano    int NOT NULL DEFAULT 0,
    id_ref    int NOT NULL,
    nom_tabla nvarchar(128) NOT NULL
);
