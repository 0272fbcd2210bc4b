-- The account book's tables. They load into any database: mariadb evdavo < evdavo.sql
CREATE TABLE IF NOT EXISTS person (
  id INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  name VARCHAR(100) NOT NULL,
  deleteflag INT NOT NULL DEFAULT 0
) DEFAULT CHARSET = utf8mb4;

-- type 0 is income, 1 is expense
CREATE TABLE IF NOT EXISTS kamoku (
  id INT NOT NULL PRIMARY KEY,
  name VARCHAR(100) NOT NULL,
  type INT NOT NULL DEFAULT 0,
  deleteflag INT NOT NULL DEFAULT 0
) DEFAULT CHARSET = utf8mb4;

CREATE TABLE IF NOT EXISTS denpyo (
  id INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  person INT NOT NULL,
  kamoku INT NOT NULL,
  type INT NOT NULL,
  yen INT NOT NULL,
  ymd DATE NOT NULL,
  memo VARCHAR(255) NOT NULL DEFAULT '',
  KEY (person, ymd)
) DEFAULT CHARSET = utf8mb4;

-- Closing record per person and month. ymd is the first day of the month
CREATE TABLE IF NOT EXISTS shime (
  person INT NOT NULL,
  ymd DATE NOT NULL,
  zenkuri INT NOT NULL DEFAULT 0,
  nyukin INT NOT NULL DEFAULT 0,
  syukkin INT NOT NULL DEFAULT 0,
  PRIMARY KEY (person, ymd)
) DEFAULT CHARSET = utf8mb4;

-- Memo choices per category
CREATE TABLE IF NOT EXISTS tekiyosub (
  kamoku INT NOT NULL,
  memo VARCHAR(255) NOT NULL,
  PRIMARY KEY (kamoku, memo)
) DEFAULT CHARSET = utf8mb4;

INSERT INTO person (name) SELECT '本人' FROM DUAL WHERE NOT EXISTS (SELECT 1 FROM person);
