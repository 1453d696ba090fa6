-- group I
CREATE TABLE IF NOT EXISTS prs.tbl_nvdr_trade (symbol VARCHAR(20), trade_date DATE, buy_volume BIGINT, sell_volume BIGINT,
  buy_value DECIMAL(20,2), sell_value DECIMAL(20,2), PRIMARY KEY (symbol, trade_date));
-- Group M's tables, as M's part makes them.
CREATE TABLE IF NOT EXISTS psims.tbl_dividend (symbol VARCHAR(20) NOT NULL, year INT, xd_date DATE NOT NULL, dps DECIMAL(12,4), PRIMARY KEY (symbol, xd_date));
CREATE TABLE IF NOT EXISTS psims.tbl_fg_score (symbol VARCHAR(20) NOT NULL, year INT NOT NULL, quarter INT NOT NULL, f_score INT, g_score INT,
  PRIMARY KEY (symbol, year, quarter));
