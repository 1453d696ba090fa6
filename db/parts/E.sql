-- News and IR (PSIMS); live shows, videos and the news read log (NEWCUSTOMER).
CREATE TABLE IF NOT EXISTS psims.tbl_news (news_id INT PRIMARY KEY, news_date DATETIME, symbol VARCHAR(20), source VARCHAR(20),
  news_type VARCHAR(20), category VARCHAR(20), headline VARCHAR(500), content TEXT);
CREATE TABLE IF NOT EXISTS psims.tbl_news_source (source VARCHAR(20) PRIMARY KEY, name VARCHAR(100));
CREATE TABLE IF NOT EXISTS psims.tbl_news_user_source (user_id VARCHAR(50), source VARCHAR(20), PRIMARY KEY (user_id, source));
ALTER TABLE psims.tbl_company ADD COLUMN IF NOT EXISTS ir_url VARCHAR(200);
CREATE TABLE IF NOT EXISTS psims.tbl_investor_station (symbol VARCHAR(20), show_time DATETIME, title VARCHAR(200), file VARCHAR(200),
  PRIMARY KEY (symbol, show_time));
CREATE TABLE IF NOT EXISTS newcustomer.tbl_live (channel VARCHAR(20), title VARCHAR(200), start_time DATETIME, end_time DATETIME,
  stream VARCHAR(200), PRIMARY KEY (channel, start_time));
CREATE TABLE IF NOT EXISTS newcustomer.tbl_video (video_id INT PRIMARY KEY, category VARCHAR(50), title VARCHAR(200), file VARCHAR(200),
  video_date DATETIME, views INT);
CREATE TABLE IF NOT EXISTS newcustomer.tbl_log_news (user_id VARCHAR(50), news_id INT, symbol VARCHAR(20), source VARCHAR(20), log_time DATETIME);
