-- 家計簿の表。どのデータベースにも読み込める: mariadb evdavo < evdavo.sql
CREATE TABLE IF NOT EXISTS person (
  id INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  name VARCHAR(100) NOT NULL,
  deleteflag INT NOT NULL DEFAULT 0
) DEFAULT CHARSET = utf8mb4;

-- type 0 は入金、1 は出金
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

-- 人と月ごとの収支記録。ymd はその月の 1 日
CREATE TABLE IF NOT EXISTS shime (
  person INT NOT NULL,
  ymd DATE NOT NULL,
  zenkuri INT NOT NULL DEFAULT 0,
  nyukin INT NOT NULL DEFAULT 0,
  syukkin INT NOT NULL DEFAULT 0,
  PRIMARY KEY (person, ymd)
) DEFAULT CHARSET = utf8mb4;

-- 科目ごとの摘要の選択肢
CREATE TABLE IF NOT EXISTS tekiyosub (
  kamoku INT NOT NULL,
  memo VARCHAR(255) NOT NULL,
  PRIMARY KEY (kamoku, memo)
) DEFAULT CHARSET = utf8mb4;

INSERT INTO person (name) SELECT '本人' FROM DUAL WHERE NOT EXISTS (SELECT 1 FROM person);
