-- The tables and columns that POUpdtPOR's queries read and write.
create table adcompany (compcode varchar(10), compid varchar(10), compname varchar(100));
create table adbranches (brancode int, brandesc varchar(100), address varchar(200), city varchar(50),
  telno varchar(50), taxregno varchar(50), iscancel int);
create table aduserbrans (userid varchar(20), brancode int);
create table adusers (userid varchar(20), username varchar(100), usertype varchar(1), defaultmodule varchar(20),
  brancode int, reportdays int, showdb int, bdateentry int, salespers int, spercode varchar(20),
  sperdesc varchar(100), reportlimitdays int);
create table admenu (moduleid varchar(20), formtype varchar(1), menudesc varchar(100));
create table adsetup (brancode int, componentpath varchar(200), cashcode varchar(20), bankcode varchar(20),
  staxpct numeric, commcode varchar(20), ageperd1 int, ageperd2 int, ageperd3 int, ageperd4 int,
  msginvoices varchar(200), msgcomplaint varchar(200), smsoption int, emailoption int, swbrglobal_entry int,
  retaildisclimit numeric, smsinvamnt numeric, smsoutsamnt numeric, reportlimitdays int, smtpaddress varchar(100),
  portnumber int, emailfrom varchar(100), password varchar(100), enablessl int, ftp_hostname varchar(100),
  ftp_username varchar(100), ftp_password varchar(100), ftp_hostname_items varchar(100),
  ftp_username_items varchar(100), ftp_password_items varchar(100), web_picturl varchar(200), lastupdt date);
create table glaccts (brancode int, acctcode varchar(20), acctdesc varchar(100), telno varchar(50),
  strno varchar(50), accttype varchar(50), ctrldetl int, pcatecode int, inactive int, iscancel int);
create table glmast (brancode int, vochtype varchar(5), vochno varchar(20), vochdate date,
  corrcode varchar(20), corrdesc varchar(100), prtyname varchar(100), telno varchar(50), address varchar(200),
  spercode varchar(20), refno varchar(20), refdate date, remarks varchar(200), remarksheading varchar(200),
  footer1 varchar(200), footer2 varchar(200), shipmethod varchar(50), shipterms varchar(50), payterms varchar(50),
  deliverydate varchar(50), deliveryplace varchar(50), cartamnt numeric, invdiscp numeric, invdisca numeric,
  roundamnt numeric, cheqno varchar(20), cheqdate date, cheqbank varchar(50), tcollamnt numeric, collcash numeric,
  collcheq numeric, adjcode varchar(20), adjamnt numeric, squoteno varchar(20), sorderno varchar(20),
  smsno varchar(50), emailid varchar(100), projcode varchar(20), projdesc varchar(100), commcode2 varchar(20),
  commdesc2 varchar(100), commamnt2 numeric, commremarks2 varchar(200), plumbcode varchar(20),
  plumbdesc varchar(100), plumbchgs numeric, cardcode varchar(20), carddesc varchar(100), cardchgs numeric,
  cardcd varchar(20), collcard numeric, cardno varchar(30), cardbank varchar(50), docstatus varchar(10),
  iscancel int, cancuser varchar(20), cancdate varchar(20), entruser varchar(20), entrdate varchar(20),
  updtuser varchar(20), updtdate varchar(20));
create table gltran (brancode int, vochtype varchar(5), vochno varchar(20), acctcode varchar(20),
  amount numeric, iscancel int);
create table ictran (brancode int, vochtype varchar(5), vochno varchar(20), tranno int, vochdate date,
  locacode int, itemcode int, baseunit varchar(20), pkngunit varchar(20), qty numeric, qtyc numeric, qtyp numeric,
  qtydsp numeric, rate numeric, amount numeric, discpct numeric, discamnt numeric, staxpct numeric,
  staxamnt numeric, netamnt numeric, commpct numeric, commamnt numeric, calccost int, costqty numeric,
  costrate numeric, costamnt numeric, stcktran int, drcrtype varchar(1), drcrsign int, drqty numeric,
  dramount numeric, crqty numeric, cramount numeric, itemremarks varchar(200), porno varchar(20),
  porqty numeric, porgrnqty numeric, porbalqty numeric, iscancel int);
create table icitems (brancode int, itemcode int, refitemcode varchar(20), itemdesc varchar(100),
  brandcode int, packsize numeric, pkngunit varchar(20), measunit varchar(20), staxpct numeric,
  purcprice numeric, inactive int, iscancel int);
create table icitemrate (itemcode int, pcatecode int, effedate date, batchrate numeric);
create table icitembrands (brandcode int, branddesc varchar(100));
create table icloca (locacode int, locadesc varchar(100));
