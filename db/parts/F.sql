-- group F
CREATE TABLE IF NOT EXISTS prs.tbl_index_member (index_symbol VARCHAR(20), symbol VARCHAR(20), PRIMARY KEY (index_symbol, symbol));
CREATE TABLE IF NOT EXISTS prs.tbl_warrant (symbol VARCHAR(20) PRIMARY KEY, underlying VARCHAR(20), exercise_price DECIMAL(12,2),
  exercise_ratio DECIMAL(12,4), expire_date DATE);
CREATE TABLE IF NOT EXISTS prs.tbl_spread (price_from DECIMAL(12,2) PRIMARY KEY, price_to DECIMAL(12,2), spread DECIMAL(12,2));
INSERT IGNORE INTO prs.tbl_spread VALUES (0,2,0.01),(2,5,0.02),(5,10,0.05),(10,25,0.1),(25,100,0.25),(100,200,0.5),(200,400,1),(400,99999,2);
CREATE TABLE IF NOT EXISTS prs.tbl_default_symbol (seq INT PRIMARY KEY, symbol VARCHAR(20));
CREATE TABLE IF NOT EXISTS psims.tbl_director (symbol VARCHAR(20), seq INT, name_th VARCHAR(200), name_en VARCHAR(200),
  position_th VARCHAR(200), position_en VARCHAR(200), PRIMARY KEY (symbol, seq));
CREATE TABLE IF NOT EXISTS afet.tbl_symbol_toru (symbol VARCHAR(30) PRIMARY KEY);
