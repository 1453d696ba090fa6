-- group M
ALTER TABLE psims.tbl_company ADD COLUMN IF NOT EXISTS fiscal_year_end VARCHAR(5);
CREATE TABLE IF NOT EXISTS psims.tbl_dividend (symbol VARCHAR(20), year INT, xd_date DATE, dps DECIMAL(12,4), PRIMARY KEY (symbol, xd_date));
CREATE TABLE IF NOT EXISTS psims.tbl_form56 (symbol VARCHAR(20), year INT, url VARCHAR(300), PRIMARY KEY (symbol, year));
CREATE TABLE IF NOT EXISTS psims.tbl_form246 (symbol VARCHAR(20), report_date DATE, holder VARCHAR(200), action VARCHAR(20), percent DECIMAL(8,4));
CREATE TABLE IF NOT EXISTS psims.tbl_forecast (symbol VARCHAR(20), year INT, broker VARCHAR(50), eps DECIMAL(12,4), target_price DECIMAL(12,2), PRIMARY KEY (symbol, year, broker));
CREATE TABLE IF NOT EXISTS psims.tbl_fg_score (symbol VARCHAR(20), year INT, quarter INT, f_score INT, g_score INT, PRIMARY KEY (symbol, year, quarter));
CREATE TABLE IF NOT EXISTS psims.tbl_fundamental_status (code VARCHAR(20) PRIMARY KEY, detail VARCHAR(500));
