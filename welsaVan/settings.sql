-- welsaVan settings database (settings.sdf): check templates and their font and page rows.
-- xl* tables hold the Excel templates, wd* tables the Word templates.
CREATE TABLE xlSetName (
  CriteriaID INTEGER PRIMARY KEY AUTOINCREMENT,
  CriteriaName nvarchar(100),
  Select_Form int,
  FontSizeDefine int,
  PageSetupDefine int
);
CREATE TABLE xlFont (
  FontID INTEGER PRIMARY KEY AUTOINCREMENT,
  CriteriaID int,
  FontName nvarchar(100),
  FontSize float,
  FontColor int,
  FontStyle int
);
CREATE TABLE xlPage (
  PageID INTEGER PRIMARY KEY AUTOINCREMENT,
  CriteriaID int,
  PaperSize int,
  Orientation int,
  TopMargin float,
  BottomMargin float,
  LeftMargin float,
  RightMargin float,
  HeaderMargin float,
  FooterMargin float
);
CREATE TABLE wdSetName (
  CriteriaID INTEGER PRIMARY KEY AUTOINCREMENT,
  CriteriaName nvarchar(100),
  Select_Form int,
  FontSizeDefine int,
  PageSetupDefine int
);
CREATE TABLE wdFont (
  FontID INTEGER PRIMARY KEY AUTOINCREMENT,
  CriteriaID int,
  FontName nvarchar(100),
  FontSize float,
  FontColor int,
  FontStyle int
);
CREATE TABLE wdPage (
  PageID INTEGER PRIMARY KEY AUTOINCREMENT,
  CriteriaID int,
  PaperSize int,
  Orientation int,
  TopMargin float,
  BottomMargin float,
  LeftMargin float,
  RightMargin float,
  HeaderMargin float,
  FooterMargin float
);
