-- group O
CREATE TABLE IF NOT EXISTS html5.tbl_template (user_id VARCHAR(50), template_type VARCHAR(50), template_name VARCHAR(100),
  template_data MEDIUMTEXT, update_time DATETIME, PRIMARY KEY (user_id, template_type, template_name));
CREATE TABLE IF NOT EXISTS html5.tbl_html5_user (user_id VARCHAR(50) PRIMARY KEY, template MEDIUMTEXT, set_flow CHAR(1),
  general_config TEXT, standard_template VARCHAR(100));
CREATE TABLE IF NOT EXISTS html5.tbl_startup_window (user_id VARCHAR(50), template_name VARCHAR(100), window_id VARCHAR(50),
  window_type VARCHAR(50), window_config TEXT, PRIMARY KEY (user_id, template_name, window_id));
