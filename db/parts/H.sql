-- group H
CREATE TABLE IF NOT EXISTS prs.tbl_market_status (market VARCHAR(10) PRIMARY KEY, status VARCHAR(10), last_update DATETIME);
CREATE TABLE IF NOT EXISTS prs.tbl_market_status_ref (market VARCHAR(10), status VARCHAR(10), description VARCHAR(100), PRIMARY KEY (market, status));
CREATE TABLE IF NOT EXISTS prs.tbl_trading_session (market VARCHAR(10), session VARCHAR(10), start_time TIME, end_time TIME, PRIMARY KEY (market, session));
-- Holidays of a market (SET, TFEX) or of a symbol with a calendar of its own.
CREATE TABLE IF NOT EXISTS prs.tbl_holiday (symbol VARCHAR(30), holiday DATE, description VARCHAR(200), PRIMARY KEY (symbol, holiday));
-- Reported trades: PT put-through, BT block trade.
ALTER TABLE prs.tbl_trade_log ADD COLUMN IF NOT EXISTS trade_type VARCHAR(2) NOT NULL DEFAULT '';
