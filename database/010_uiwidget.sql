-- 010: the dashboard widgets (UI/Chart.vb and the chart-like EasyPie, EasyLine, SparkLine, Funnel; UI/Rss.vb).

-- Chart settings that several chart modules share: a module naming one by Modules.ChartSettingName is drawn with
-- these in place of its own chart columns of the same names (ChartTypeId; Labels: the column of the labels; Series:
-- the column whose values are the series, blank: a serie per value column; ChartValues: the value columns; the
-- comma-separated colours, serie types and names; the chart's JSON options). Descrip says what the chart shows.
CREATE TABLE IF NOT EXISTS ChartSettings (
  SettingName varchar(128) NOT NULL PRIMARY KEY,
  Descrip varchar(256) NULL,
  ChartTypeId varchar(50) NULL,
  Labels text NULL,
  Series text NULL,
  ChartValues text NULL,
  ChartBackground varchar(256) NULL,
  ChartBorder varchar(256) NULL,
  MixedChartTypes varchar(1000) NULL,
  MixedChartLabels varchar(1000) NULL,
  JsonOptions mediumtext NULL
);

-- An RSS module reads the feed at its Path: the news feed of the stand-in (stubs/services.py, /rss/<name>).
INSERT IGNORE INTO Modules (ModuleName, TypeId, Title, `Path`, PageSize)
VALUES ('RssNews', 'rss', 'News', 'http://127.0.0.1:18600/rss/news', 10);
