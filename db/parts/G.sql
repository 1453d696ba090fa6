-- group G
-- World markets: kind I index, X exchange rate, C commodity.
CREATE TABLE IF NOT EXISTS prs.tbl_world_market (symbol VARCHAR(20) PRIMARY KEY, kind CHAR(1), prior DECIMAL(14,4), last DECIMAL(14,4), last_update DATETIME);
