CREATE TABLE IF NOT EXISTS promocion (
    cal_ID serial PRIMARY KEY,
    cal_Tipo varchar(20) NOT NULL,
    cal_Secuencia integer NOT NULL,
    cal_Titulo varchar(200) NOT NULL,
    cal_Vinculo varchar(500),
    cal_Activo boolean NOT NULL
);
