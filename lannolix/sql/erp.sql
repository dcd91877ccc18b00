-- ERP database schema, firm 001 (tbl_001_), period 01 (tbl_001_01_): the tables and columns that lannolix
-- and JetShopTrans use. Loaded into both the head-office and the branch database; the JetTrans_* log and
-- queue tables are not here, the program creates them (Tablo_Olustur).
CREATE TABLE [dbo].[tbl_001_cari] (
    [a_id] int NOT NULL, [a_aadi] nvarchar(100) NULL, [a_abakiye] float NULL, [a_ack] nvarchar(max) NULL,
    [a_ack2] nvarchar(max) NULL, [a_adi] nvarchar(100) NULL, [a_aile] nvarchar(10) NULL, [a_akpas] nvarchar(10) NULL,
    [a_ana] nvarchar(20) NULL, [a_aon] int NULL, [a_aonk] int NULL, [a_ayvadeor] int NULL, [a_baba] nvarchar(20) NULL,
    [a_bakiye] float NULL, [a_bakiyetur] nvarchar(100) NULL, [a_barkod] nvarchar(30) NULL, [a_bbakiye] float NULL,
    [a_bloke] int NULL, [a_cdate] datetime NULL, [a_cilt] nvarchar(10) NULL, [a_crisk] int NULL, [a_crisklim] float NULL,
    [a_csifre] nvarchar(100) NULL, [a_ctime] datetime NULL, [a_cuser] int NULL, [a_cuzdan] nvarchar(10) NULL,
    [a_dalacak] float NULL, [a_dalacakvadetar] datetime NULL, [a_dborc] float NULL, [a_dborcvadetar] datetime NULL,
    [a_dini] nvarchar(10) NULL, [a_dogtar] datetime NULL, [a_dogyer] nvarchar(20) NULL, [a_fadres1] nvarchar(100) NULL,
    [a_fadres2] nvarchar(100) NULL, [a_fadres3] nvarchar(100) NULL, [a_femail] nvarchar(50) NULL,
    [a_ffax] nvarchar(50) NULL, [a_fgsm] nvarchar(50) NULL, [a_fgsm2] nvarchar(50) NULL, [a_fistel1] nvarchar(50) NULL,
    [a_fistel2] nvarchar(50) NULL, [a_fpkod] nvarchar(50) NULL, [a_fsehir] nvarchar(50) NULL, [a_ftel] nvarchar(50) NULL,
    [a_fulke] int NULL, [a_fweb] nvarchar(50) NULL, [a_grup1] nvarchar(10) NULL, [a_grup2] nvarchar(10) NULL,
    [a_grup3] nvarchar(10) NULL, [a_hgrp] nvarchar(100) NULL, [a_hpid] int NULL, [a_hpidsat] int NULL,
    [a_hpidsatuv] int NULL, [a_hpiduv] int NULL, [a_htur] nvarchar(100) NULL, [a_ilce] nvarchar(20) NULL,
    [a_ilgili] nvarchar(100) NULL, [a_ili] nvarchar(20) NULL, [a_iskmeb] float NULL, [a_iskoran] float NULL,
    [a_issicaltar] datetime NULL, [a_issicno] nvarchar(20) NULL, [a_kangr] nvarchar(5) NULL,
    [a_kayitno] nvarchar(10) NULL, [a_kef1_adi] nvarchar(30) NULL, [a_kef1_adr1] nvarchar(50) NULL,
    [a_kef1_adr2] nvarchar(50) NULL, [a_kef1_adr3] nvarchar(50) NULL, [a_kef1_ana] nvarchar(30) NULL,
    [a_kef1_baba] nvarchar(30) NULL, [a_kef1_dtar] datetime NULL, [a_kef1_dyer] nvarchar(30) NULL,
    [a_kef1_gsm] nvarchar(20) NULL, [a_kef1_tck] nvarchar(11) NULL, [a_kef1_tlf] nvarchar(20) NULL,
    [a_kef2_adi] nvarchar(30) NULL, [a_kef2_adr1] nvarchar(50) NULL, [a_kef2_adr2] nvarchar(50) NULL,
    [a_kef2_adr3] nvarchar(50) NULL, [a_kef2_ana] nvarchar(30) NULL, [a_kef2_baba] nvarchar(30) NULL,
    [a_kef2_dtar] datetime NULL, [a_kef2_dyer] nvarchar(30) NULL, [a_kef2_gsm] nvarchar(20) NULL,
    [a_kef2_tck] nvarchar(11) NULL, [a_kef2_tlf] nvarchar(20) NULL, [a_kod] nvarchar(20) NULL,
    [a_kutuk] nvarchar(10) NULL, [a_mahalle] nvarchar(20) NULL, [a_mahid] int NULL, [a_mdate] datetime NULL,
    [a_mtime] datetime NULL, [a_muser] int NULL, [a_ogrup1] nvarchar(50) NULL, [a_ogrup2] nvarchar(50) NULL,
    [a_ogrup3] nvarchar(50) NULL, [a_ogrup4] nvarchar(50) NULL, [a_oncekisoy] nvarchar(20) NULL, [a_perid] int NULL,
    [a_puan] float NULL, [a_puancarp] float NULL, [a_ref_cari_id] int NULL, [a_resim] nvarchar(max) NULL,
    [a_risk] int NULL, [a_risklim] float NULL, [a_sadres1] nvarchar(100) NULL, [a_sadres2] nvarchar(100) NULL,
    [a_sadres3] nvarchar(100) NULL, [a_semail] nvarchar(50) NULL, [a_serino] nvarchar(20) NULL, [a_seviye] int NULL,
    [a_sevnot] nvarchar(250) NULL, [a_sfax] nvarchar(50) NULL, [a_sgsm] nvarchar(50) NULL, [a_son] int NULL,
    [a_sonk] int NULL, [a_spkod] nvarchar(50) NULL, [a_srisk] int NULL, [a_srisklim] float NULL,
    [a_ssehir] nvarchar(50) NULL, [a_stel] nvarchar(50) NULL, [a_subeid] int NULL, [a_sulke] int NULL,
    [a_sweb] nvarchar(50) NULL, [a_tckimlik] nvarchar(11) NULL, [a_toprisklim] float NULL, [a_unvan1] nvarchar(100) NULL,
    [a_unvan2] nvarchar(100) NULL, [a_uyruk] nvarchar(10) NULL, [a_vd] nvarchar(30) NULL, [a_versebeb] nvarchar(30) NULL,
    [a_vertar] datetime NULL, [a_veryer] nvarchar(20) NULL, [a_vguna] int NULL, [a_vguns] int NULL,
    [a_vn] nvarchar(30) NULL, PRIMARY KEY ([a_id]))
GO
CREATE TABLE [dbo].[tbl_001_kimlik] (
    [a_tur] int NOT NULL, [a_id] int NOT NULL, [a_aile] nvarchar(10) NULL, [a_ana] nvarchar(20) NULL,
    [a_baba] nvarchar(20) NULL, [a_bloke] int NULL, [a_cdate] datetime NULL, [a_cilt] nvarchar(10) NULL,
    [a_ctime] datetime NULL, [a_cuser] int NULL, [a_cuzdan] nvarchar(10) NULL, [a_dini] nvarchar(10) NULL,
    [a_dogtar] datetime NULL, [a_dogyer] nvarchar(20) NULL, [a_ilce] nvarchar(20) NULL, [a_ili] nvarchar(20) NULL,
    [a_kangr] nvarchar(5) NULL, [a_kayitno] nvarchar(10) NULL, [a_kutuk] nvarchar(10) NULL,
    [a_mahalle] nvarchar(20) NULL, [a_mdate] datetime NULL, [a_mtime] datetime NULL, [a_muser] int NULL,
    [a_oncekisoy] nvarchar(20) NULL, [a_serino] nvarchar(20) NULL, [a_tckimlik] nvarchar(11) NULL,
    [a_uyruk] nvarchar(10) NULL, [a_versebeb] nvarchar(30) NULL, [a_vertar] datetime NULL, [a_veryer] nvarchar(20) NULL,
    PRIMARY KEY ([a_tur], [a_id]))
GO
CREATE TABLE [dbo].[tbl_001_stok] (
    [a_id] int NOT NULL, [a_1birim] nvarchar(10) NULL, [a_1brmbar] nvarchar(30) NULL, [a_1brmbartip] nvarchar(20) NULL,
    [a_1brmcar] float NULL, [a_1brmfiy] float NULL, [a_1brmkurid] int NULL, [a_2birim] nvarchar(50) NULL,
    [a_2brmbar] nvarchar(30) NULL, [a_2brmbartip] nvarchar(20) NULL, [a_2brmcar] float NULL, [a_2brmfiy] float NULL,
    [a_2brmkurid] int NULL, [a_aadi] nvarchar(255) NULL, [a_acik] nvarchar(100) NULL, [a_adi] nvarchar(255) NULL,
    [a_afiyat] float NULL, [a_afkurid] int NULL, [a_afliste] int NULL, [a_aisk] float NULL, [a_akpas] nvarchar(10) NULL,
    [a_alkdvor] float NULL, [a_aon] int NULL, [a_barkod] nvarchar(30) NULL, [a_bartip] nvarchar(20) NULL,
    [a_beden] nvarchar(10) NULL, [a_bedenid] int NULL, [a_bilgi1] nvarchar(500) NULL, [a_bilgi10] nvarchar(500) NULL,
    [a_bilgi11] nvarchar(500) NULL, [a_bilgi12] nvarchar(500) NULL, [a_bilgi13] nvarchar(500) NULL,
    [a_bilgi14] nvarchar(500) NULL, [a_bilgi15] nvarchar(500) NULL, [a_bilgi16] nvarchar(500) NULL,
    [a_bilgi17] nvarchar(500) NULL, [a_bilgi18] nvarchar(500) NULL, [a_bilgi19] nvarchar(500) NULL,
    [a_bilgi2] nvarchar(500) NULL, [a_bilgi20] nvarchar(500) NULL, [a_bilgi3] nvarchar(500) NULL,
    [a_bilgi4] nvarchar(500) NULL, [a_bilgi5] nvarchar(500) NULL, [a_bilgi6] nvarchar(500) NULL,
    [a_bilgi7] nvarchar(500) NULL, [a_bilgi8] nvarchar(500) NULL, [a_bilgi9] nvarchar(500) NULL,
    [a_birim] nvarchar(10) NULL, [a_bloke] int NULL, [a_boyid] int NULL, [a_bresim] nvarchar(250) NULL,
    [a_cdate] datetime NULL, [a_cikan] float NULL, [a_ctime] datetime NULL, [a_cuser] int NULL, [a_dipdov] int NULL,
    [a_dipfiyat] float NULL, [a_eadi] nvarchar(100) NULL, [a_ekod] nvarchar(30) NULL, [a_fcarp] int NULL,
    [a_flkul] nvarchar(1) NULL, [a_giren] float NULL, [a_grup1] nvarchar(100) NULL, [a_grup2] nvarchar(100) NULL,
    [a_grup3] nvarchar(100) NULL, [a_grup4] nvarchar(100) NULL, [a_grup5] nvarchar(100) NULL,
    [a_grup6] nvarchar(100) NULL, [a_grup7] nvarchar(100) NULL, [a_intpfisk] float NULL, [a_intpfiyat] float NULL,
    [a_intvfisk] float NULL, [a_intvfiyat] float NULL, [a_kalan] float NULL, [a_kavala] nvarchar(10) NULL,
    [a_kavalaid] int NULL, [a_kdvdh] nvarchar(1) NULL, [a_kod] nvarchar(30) NULL, [a_kresim] nvarchar(250) NULL,
    [a_kulbeden] int NULL, [a_kulkavala] int NULL, [a_kulrenk] int NULL, [a_maagort] float NULL,
    [a_maagorttar] datetime NULL, [a_mafiyatfarki] nvarchar(30) NULL, [a_mailkgilkc] float NULL,
    [a_mailkgilkctar] datetime NULL, [a_malim] nvarchar(30) NULL, [a_malim_iade] nvarchar(30) NULL,
    [a_malim_indirim] nvarchar(30) NULL, [a_marka] nvarchar(100) NULL, [a_masongilkc] float NULL,
    [a_masongilkctar] datetime NULL, [a_mauretim] float NULL, [a_mauretimtar] datetime NULL, [a_mayuragort] float NULL,
    [a_mayuragorttar] datetime NULL, [a_mdate] datetime NULL, [a_mdiger_cikis] nvarchar(30) NULL,
    [a_mdiger_giris] nvarchar(30) NULL, [a_mfire] nvarchar(30) NULL, [a_model] nvarchar(100) NULL,
    [a_msarf] nvarchar(30) NULL, [a_msatis] nvarchar(30) NULL, [a_msatis_iade] nvarchar(30) NULL,
    [a_msatis_indirim] nvarchar(30) NULL, [a_msfiyatfarki] nvarchar(30) NULL, [a_mtime] datetime NULL,
    [a_muretim_giris] nvarchar(30) NULL, [a_muser] int NULL, [a_ofiyat1] float NULL, [a_ofiyat2] float NULL,
    [a_ofiyat3] float NULL, [a_ofiyat4] float NULL, [a_ofiyat5] float NULL, [a_ofiyat6] float NULL,
    [a_ofiyisk1] float NULL, [a_ofiyisk2] float NULL, [a_ofiyisk3] float NULL, [a_ofiyisk4] float NULL,
    [a_ofiyisk5] float NULL, [a_ofiyisk6] float NULL, [a_ofkurid1] int NULL, [a_ofkurid2] int NULL,
    [a_ofkurid3] int NULL, [a_ofkurid4] int NULL, [a_ofkurid5] int NULL, [a_ofkurid6] int NULL, [a_oivy] float NULL,
    [a_okod] nvarchar(50) NULL, [a_opsgun] int NULL, [a_otvid] int NULL, [a_pesfkurid] int NULL, [a_puan] float NULL,
    [a_raf] nvarchar(20) NULL, [a_refstokid] int NULL, [a_reftip] nvarchar(1) NULL, [a_renk] int NULL,
    [a_renkadi] nvarchar(50) NULL, [a_renkid] int NULL, [a_resim] nvarchar(10) NULL, [a_sakdvor] float NULL,
    [a_selo] int NULL, [a_sfiyat] float NULL, [a_sfkurid] int NULL, [a_sfliste] int NULL, [a_sisk] float NULL,
    [a_son] int NULL, [a_subeid] int NULL, [a_tplu] nvarchar(20) NULL, [a_tur] nvarchar(20) NULL, [a_uretim] int NULL,
    [a_vadfkurid] int NULL, [a_xagir] float NULL, [a_xboy] float NULL, [a_xen] float NULL, [a_xrenk] int NULL,
    [a_xursur] int NULL, [a_xyuk] float NULL, [a_yayinevi] int NULL, [a_yazar] int NULL, [a_ykasa] nvarchar(20) NULL,
    [a_ykfiydeg] nvarchar(100) NULL, PRIMARY KEY ([a_id]))
GO
CREATE TABLE [dbo].[tbl_001_stokdeg] (
    [a_ambid] int NULL, [a_bloke] int NULL, [a_cdate] datetime NULL, [a_cikan] float NULL, [a_ctime] datetime NULL,
    [a_cuser] int NULL, [a_giren] float NULL, [a_id] int NULL, [a_kalan] float NULL, [a_maxstok] float NULL,
    [a_mdate] datetime NULL, [a_minstok] float NULL, [a_mtime] datetime NULL, [a_muser] int NULL,
    [a_onem] nvarchar(100) NULL)
GO
CREATE TABLE [dbo].[tbl_001_stoklot] (
    [a_bartip] nvarchar(100) NULL, [a_bcarp] float NULL, [a_birim] nvarchar(100) NULL, [a_cikan] float NULL,
    [a_fiyat] float NULL, [a_giren] float NULL, [a_kalan] float NULL, [a_lotadi] nvarchar(100) NULL, [a_sid] int NULL)
GO
CREATE TABLE [dbo].[tbl_001_stokparti] (
    [a_ack] nvarchar(max) NULL, [a_b1] nvarchar(100) NULL, [a_b2] nvarchar(100) NULL, [a_b3] nvarchar(100) NULL,
    [a_b4] nvarchar(100) NULL, [a_b5] nvarchar(100) NULL, [a_cari_id] int NULL, [a_cikan] float NULL,
    [a_depo_id] int NULL, [a_giren] float NULL, [a_id] int NULL, [a_lotno] nvarchar(100) NULL,
    [a_partino] nvarchar(100) NULL, [a_sira] int NULL, [a_sonkultar] datetime NULL, [a_stok_id] int NULL,
    [a_tarih] datetime NULL, [a_tur] int NULL)
GO
CREATE TABLE [dbo].[tbl_001_stok_asortimas] (
    [a_adi] nvarchar(100) NULL, [a_barkod] nvarchar(100) NULL, [a_id] int NULL, [a_kod] nvarchar(100) NULL,
    [a_stok_id] int NULL)
GO
CREATE TABLE [dbo].[tbl_001_stokfiypro] (
    [a_btarih] datetime NULL, [a_cari_id] int NULL, [a_cgrup] nvarchar(100) NULL, [a_cturu] nvarchar(100) NULL,
    [a_fiyat] float NULL, [a_fiypol] int NULL, [a_grup1] nvarchar(100) NULL, [a_grup2] nvarchar(100) NULL,
    [a_grup3] nvarchar(100) NULL, [a_grup4] nvarchar(100) NULL, [a_grup5] nvarchar(100) NULL,
    [a_grup6] nvarchar(100) NULL, [a_id] int NULL, [a_isk] float NULL, [a_isk1] float NULL, [a_isk2] float NULL,
    [a_isk3] float NULL, [a_isk4] float NULL, [a_isk5] float NULL, [a_ogrup1] nvarchar(100) NULL,
    [a_ogrup2] nvarchar(100) NULL, [a_ogrup3] nvarchar(100) NULL, [a_ogrup4] nvarchar(100) NULL, [a_seviye] int NULL,
    [a_starih] datetime NULL, [a_stok_id] int NULL, [a_tumcari] int NULL, [a_tumstok] int NULL, [a_tur] nvarchar(100) NULL)
GO
CREATE TABLE [dbo].[tbl_001_stokfiyprosube] (
    [a_pro_id] int NULL, [a_sube_id] int NULL)
GO
CREATE TABLE [dbo].[tbl_001_flistem] (
    [a_aktif] nvarchar(100) NULL, [a_btarih] datetime NULL, [a_c_id] int NULL, [a_hgrp] nvarchar(100) NULL,
    [a_id] int NULL, [a_starih] datetime NULL, [a_subeid] int NULL)
GO
CREATE TABLE [dbo].[tbl_001_flisted] (
    [a_adoviz] int NULL, [a_afiyat] float NULL, [a_fid] int NULL, [a_sdoviz] int NULL, [a_sfiyat] float NULL,
    [a_sid] int NULL)
GO
CREATE TABLE [dbo].[tbl_001_fiyatrota] (
    [a_adi] nvarchar(100) NULL, [a_id] int NULL, [a_sira] int NULL, [a_statu] int NULL)
GO
CREATE TABLE [dbo].[tbl_001_ambar] (
    [a_id] int NOT NULL, [a_adi] nvarchar(100) NULL, [a_adres1] nvarchar(100) NULL, [a_adres2] nvarchar(100) NULL,
    [a_adres3] nvarchar(100) NULL, [a_bloke] int NULL, [a_cari_id] int NULL, [a_cdate] datetime NULL,
    [a_ctime] datetime NULL, [a_cuser] int NULL, [a_kod] nvarchar(100) NULL, [a_mdate] datetime NULL,
    [a_mtime] datetime NULL, [a_muser] int NULL, [a_subeid] int NULL, [a_telefon] nvarchar(100) NULL, [a_tip] int NULL,
    [a_vda] nvarchar(100) NULL, [a_vno] nvarchar(100) NULL, PRIMARY KEY ([a_id]))
GO
CREATE TABLE [dbo].[tbl_001_kasa] (
    [a_id] int NOT NULL, [a_abakiye] float NULL, [a_adi] nvarchar(100) NULL, [a_bakiye] float NULL,
    [a_bakiyetur] nvarchar(100) NULL, [a_bbakiye] float NULL, [a_bloke] int NULL, [a_cdate] datetime NULL,
    [a_ctime] datetime NULL, [a_cuser] int NULL, [a_dalacak] float NULL, [a_dborc] float NULL, [a_hpid] int NULL,
    [a_isldov] int NULL, [a_kod] nvarchar(100) NULL, [a_mdate] datetime NULL, [a_mtime] datetime NULL,
    [a_muser] int NULL, [a_sube_id] int NULL, PRIMARY KEY ([a_id]))
GO
CREATE TABLE [dbo].[tbl_001_banka] (
    [a_id] int NOT NULL, [a_abakiye] float NULL, [a_adi] nvarchar(100) NULL, [a_adres] nvarchar(100) NULL,
    [a_akpas] nvarchar(100) NULL, [a_bakiye] float NULL, [a_bakiyetur] nvarchar(100) NULL, [a_bbakiye] float NULL,
    [a_bloke] int NULL, [a_bnkid] int NULL, [a_cdate] datetime NULL, [a_ctime] datetime NULL, [a_cuser] int NULL,
    [a_dalacak] float NULL, [a_dbnkkor] float NULL, [a_dborc] float NULL, [a_fax] nvarchar(100) NULL,
    [a_gsm] nvarchar(100) NULL, [a_hesgun] int NULL, [a_hpid] int NULL, [a_hpidhd] int NULL, [a_hpidmas] int NULL,
    [a_hpidtahcek] int NULL, [a_hpidtahsen] int NULL, [a_hpidtemcek] int NULL, [a_hpidtemsen] int NULL,
    [a_hpidverilencek] int NULL, [a_iban] nvarchar(100) NULL, [a_ilgili] nvarchar(100) NULL, [a_isldov] int NULL,
    [a_kod] nvarchar(100) NULL, [a_maxtaksay] int NULL, [a_mdate] datetime NULL, [a_mtime] datetime NULL,
    [a_muser] int NULL, [a_sadi] nvarchar(100) NULL, [a_secenek] int NULL, [a_serkdv] float NULL,
    [a_skod] nvarchar(100) NULL, [a_sube_id] int NULL, [a_subid] int NULL, [a_takor] float NULL, [a_tekor] float NULL,
    [a_tel] nvarchar(100) NULL, [a_tur] int NULL, PRIMARY KEY ([a_id]))
GO
CREATE TABLE [dbo].[tbl_001_bankatakor] (
    [a_bankaid] int NULL, [a_bloke] int NULL, [a_cdate] datetime NULL, [a_ctime] datetime NULL, [a_cuser] int NULL,
    [a_gun] int NULL, [a_kes] float NULL, [a_mdate] datetime NULL, [a_mtime] datetime NULL, [a_muser] int NULL,
    [a_oran] float NULL, [a_puan] float NULL, [a_taksay] int NULL)
GO
CREATE TABLE [dbo].[tbl_001_bankageriodeme] (
    [a_bankaid] int NULL, [a_bloke] int NULL, [a_cdate] datetime NULL, [a_ctime] datetime NULL, [a_cuser] int NULL,
    [a_gun] int NULL, [a_kes] float NULL, [a_mdate] datetime NULL, [a_mtime] datetime NULL, [a_muser] int NULL,
    [a_oran] float NULL, [a_puan] float NULL, [a_taksay] int NULL)
GO
CREATE TABLE [dbo].[tbl_001_personel] (
    [a_id] int NOT NULL, [a_adi] nvarchar(100) NULL, [a_adres1] nvarchar(100) NULL, [a_adres2] nvarchar(100) NULL,
    [a_adres3] nvarchar(100) NULL, [a_aile] nvarchar(10) NULL, [a_ana] nvarchar(20) NULL, [a_baba] nvarchar(20) NULL,
    [a_bloke] int NULL, [a_bolumid] int NULL, [a_cdate] datetime NULL, [a_cilt] nvarchar(10) NULL,
    [a_cinsiyet] nvarchar(100) NULL, [a_ctime] datetime NULL, [a_cuser] int NULL, [a_cuzdan] nvarchar(10) NULL,
    [a_dini] nvarchar(10) NULL, [a_dogtar] datetime NULL, [a_dogyer] nvarchar(20) NULL, [a_fax] nvarchar(100) NULL,
    [a_gorevid] int NULL, [a_grup] nvarchar(100) NULL, [a_gsm] nvarchar(100) NULL, [a_ictar] datetime NULL,
    [a_igtar] datetime NULL, [a_ilce] nvarchar(20) NULL, [a_ili] nvarchar(20) NULL, [a_kangr] nvarchar(5) NULL,
    [a_kayitno] nvarchar(10) NULL, [a_kod] nvarchar(100) NULL, [a_kutuk] nvarchar(10) NULL, [a_maas] float NULL,
    [a_mahalle] nvarchar(20) NULL, [a_mdate] datetime NULL, [a_mdnhal] nvarchar(100) NULL, [a_meslekid] int NULL,
    [a_mtime] datetime NULL, [a_muhid] int NULL, [a_muser] int NULL, [a_oncekisoy] nvarchar(20) NULL,
    [a_pdks] nvarchar(100) NULL, [a_puantaj] nvarchar(100) NULL, [a_serino] nvarchar(20) NULL,
    [a_signo] nvarchar(100) NULL, [a_sirano] int NULL, [a_statu] int NULL, [a_sube_id] int NULL,
    [a_tahsil] nvarchar(100) NULL, [a_tckimlik] nvarchar(11) NULL, [a_tel] nvarchar(100) NULL,
    [a_uyruk] nvarchar(10) NULL, [a_verno] nvarchar(100) NULL, [a_versebeb] nvarchar(30) NULL, [a_vertar] datetime NULL,
    [a_veryer] nvarchar(20) NULL, PRIMARY KEY ([a_id]))
GO
CREATE TABLE [dbo].[tbl_001_sube] (
    [a_id] int NOT NULL, [a_adi] nvarchar(100) NULL, [a_adres1] nvarchar(100) NULL, [a_adres2] nvarchar(100) NULL,
    [a_adres3] nvarchar(100) NULL, [a_afbno] nvarchar(100) NULL, [a_afbseri] nvarchar(100) NULL, [a_cari_id] int NULL,
    [a_cari_kod] nvarchar(100) NULL, [a_kod] nvarchar(100) NULL, [a_sfbno] nvarchar(100) NULL,
    [a_sfbseri] nvarchar(100) NULL, [a_sfisbno] nvarchar(100) NULL, [a_sfisseri] nvarchar(100) NULL,
    [a_sibno] nvarchar(100) NULL, [a_sibseri] nvarchar(100) NULL, [a_sipbno] nvarchar(100) NULL,
    [a_sipseri] nvarchar(100) NULL, [a_tebno] nvarchar(100) NULL, [a_tebseri] nvarchar(100) NULL,
    [a_telefon] nvarchar(100) NULL, [a_vda] nvarchar(100) NULL, [a_vno] nvarchar(100) NULL,
    [a_yazyol] nvarchar(100) NULL, PRIMARY KEY ([a_id]))
GO
CREATE TABLE [dbo].[tbl_001_sube_kasa] (
    [a_kasaid] int NULL, [a_subeid] int NULL)
GO
CREATE TABLE [dbo].[tbl_001_sube_banka] (
    [a_bankaid] int NULL, [a_subeid] int NULL)
GO
CREATE TABLE [dbo].[tbl_001_sube_kul] (
    [a_subeid] int NULL, [a_userid] int NULL)
GO
CREATE TABLE [dbo].[tbl_001_Tedarik] (
    [a_cariid] int NULL, [a_stokid] int NULL)
GO
CREATE TABLE [dbo].[tbl_001_dokuman] (
    [a_ack] nvarchar(max) NULL, [a_adi] nvarchar(100) NULL, [a_gid] int NULL, [a_i_dosya] nvarchar(255) NULL,
    [a_id] int NULL, [a_no] nvarchar(100) NULL, [a_rid] int NULL, [a_rtur] nvarchar(100) NULL,
    [a_s_dosya] nvarchar(255) NULL, [a_tarih] datetime NULL)
GO
CREATE TABLE [dbo].[tbl_001_dokuman_grup] (
    [a_adi] nvarchar(100) NULL, [a_id] int NULL)
GO
CREATE TABLE [dbo].[tbl_001_bordro] (
    [a_cariid] int NULL, [a_id] int NULL, [a_tur] nvarchar(100) NULL)
GO
CREATE TABLE [dbo].[tbl_001_bordrodetay] (
    [a_durum] nvarchar(100) NULL, [a_masterid] int NULL, [a_tur] nvarchar(100) NULL, [a_tutar] float NULL)
GO
CREATE TABLE [dbo].[tbl_001_yayinevi] (
    [a_id] int NOT NULL, [a_adi] nvarchar(100) NULL, [a_kod] nvarchar(30) NULL, PRIMARY KEY ([a_id]))
GO
CREATE TABLE [dbo].[tbl_001_yazar] (
    [a_id] int NOT NULL, [a_adi] nvarchar(100) NULL, [a_kod] nvarchar(30) NULL, PRIMARY KEY ([a_id]))
GO
CREATE TABLE [dbo].[tbl_001_jetsepetmas] (
    [a_id] int NOT NULL, [a_ack] nvarchar(max) NULL, [a_adsoy] nvarchar(100) NULL, [a_aktar] int NULL,
    [a_ambar_id] int NULL, [a_bno] nvarchar(100) NULL, [a_cari_id] int NULL, [a_cdate] datetime NULL,
    [a_ctime] datetime NULL, [a_cuser] int NULL, [a_durum] int NULL, [a_fatid] int NULL, [a_fattur] int NULL,
    [a_isktop] float NULL, [a_kdvtop] float NULL, [a_kesin] int NULL, [a_kod] nvarchar(100) NULL,
    [a_tarih] datetime NULL, [a_telefon] nvarchar(100) NULL, [a_terzi_cid] int NULL, [a_terzi_tut] float NULL,
    [a_tuttop] float NULL, PRIMARY KEY ([a_id]))
GO
CREATE TABLE [dbo].[tbl_001_jetsepetdet] (
    [a_1boy] float NULL, [a_1en] float NULL, [a_2boy] float NULL, [a_2en] float NULL, [a_ack] nvarchar(max) NULL,
    [a_ambar_id] int NULL, [a_asorti_id] int NULL, [a_asorti_mik] int NULL, [a_birim] nvarchar(100) NULL,
    [a_brmfiy] float NULL, [a_cari_id] int NULL, [a_cdate] datetime NULL, [a_ctime] datetime NULL, [a_cuser] int NULL,
    [a_did] int NULL, [a_dikim] float NULL, [a_dkur] float NULL, [a_dtut] float NULL, [a_fire] float NULL,
    [a_gsisko] float NULL, [a_gsiskt] float NULL, [a_id] int NULL, [a_isk] float NULL, [a_isktut] float NULL,
    [a_kdv] float NULL, [a_kdvtut] float NULL, [a_kesin] int NULL, [a_masid] int NULL, [a_mik] float NULL,
    [a_montaj] float NULL, [a_not] nvarchar(max) NULL, [a_seriack] nvarchar(max) NULL, [a_serilot] nvarchar(max) NULL,
    [a_serilotmik] nvarchar(max) NULL, [a_seriparti] nvarchar(max) NULL, [a_siparis_durum] int NULL,
    [a_siparis_id] int NULL, [a_siparis_sira] int NULL, [a_siparis_ver] int NULL, [a_sira] int NULL,
    [a_stok_id] int NULL, [a_sube_id] int NULL, [a_tarih] datetime NULL,
    [a_terzi_cid] int NULL, [a_terzi_tut] float NULL, [a_tutar] float NULL)
GO
CREATE TABLE [dbo].[tbl_001_jetsepettahsil] (
    [a_aktar] int NULL, [a_banka_id] int NULL, [a_cari_id] int NULL, [a_did] int NULL, [a_dkur] float NULL,
    [a_dtut] float NULL, [a_id] int NULL, [a_kasa_id] int NULL, [a_masid] int NULL, [a_mebla] float NULL,
    [a_tah_id] int NULL, [a_tah_tur] int NULL, [a_tak_say] int NULL, [a_tek_tak] nvarchar(100) NULL, [a_tur] int NULL)
GO
CREATE TABLE [dbo].[tbl_001_JetTrans] (
    [a_refid] int NULL, [a_reftur] int NULL)
GO
CREATE TABLE [dbo].[tbl_001_01_stkcmas] (
    [a_tur] int NOT NULL, [a_id] int NOT NULL, [a_ack] nvarchar(100) NULL, [a_adresid] int NULL, [a_ambar_id] int NULL,
    [a_bloke] int NULL, [a_bno] nvarchar(50) NULL, [a_cari_id] int NULL, [a_cdate] datetime NULL,
    [a_ciktur] nvarchar(20) NULL, [a_ctime] datetime NULL, [a_cuser] int NULL, [a_did] int NULL, [a_dkatur] int NULL,
    [a_dkayer] int NULL, [a_dkur] float NULL, [a_dtaksay] int NULL, [a_dtut] float NULL, [a_efat] int NULL,
    [a_fadres1] nvarchar(50) NULL, [a_fadres2] nvarchar(50) NULL, [a_fattur] int NULL, [a_fcari] nvarchar(50) NULL,
    [a_fl_id] int NULL, [a_fvda] nvarchar(50) NULL, [a_fvno] nvarchar(50) NULL, [a_giskonto] float NULL,
    [a_harpuan] float NULL, [a_indirtop] float NULL, [a_irsaliye] nvarchar(50) NULL, [a_irsaliyetar] datetime NULL,
    [a_isktop] float NULL, [a_ka] nvarchar(1) NULL, [a_kalisktop] float NULL, [a_katur] int NULL, [a_kayer] int NULL,
    [a_kdvtevora] float NULL, [a_kdvtevtut] float NULL, [a_kdvtop] float NULL, [a_kdvyuv] float NULL, [a_kesin] int NULL,
    [a_kod] nvarchar(50) NULL, [a_komtut] float NULL, [a_masraftop] float NULL, [a_mdate] datetime NULL,
    [a_mtime] datetime NULL, [a_muser] int NULL, [a_oivt] float NULL, [a_oplan_id] int NULL, [a_otvtop] float NULL,
    [a_personel] int NULL, [a_sipno] nvarchar(50) NULL, [a_sube_id] int NULL, [a_taksay] int NULL,
    [a_tarih] datetime NULL, [a_tuttop] float NULL, [a_vadetarihi] datetime NULL, [a_var_id] int NULL,
    [a_yer] nvarchar(50) NULL, [a_yerid] int NULL, [a_yertur] int NULL, [a_yurtdisi] int NULL,
    PRIMARY KEY ([a_tur], [a_id]))
GO
CREATE TABLE [dbo].[tbl_001_01_stkcdet] (
    [a_tur] int NOT NULL, [a_id] int NOT NULL, [a_sira] int NOT NULL, [a_ack] nvarchar(100) NULL, [a_ambar_id] int NULL,
    [a_asorti_id] int NULL, [a_asorti_mik] int NULL, [a_atar] datetime NULL, [a_barkod] nvarchar(100) NULL,
    [a_bloke] int NULL, [a_brmfiy] float NULL, [a_cari_id] int NULL, [a_did] int NULL, [a_dkur] float NULL,
    [a_dtut] float NULL, [a_durum] nvarchar(30) NULL, [a_fateh] nvarchar(5) NULL, [a_fatfiyat] float NULL,
    [a_fatid] int NULL, [a_fattur] int NULL, [a_gsisko] float NULL, [a_gsiskt] float NULL, [a_indirim] float NULL,
    [a_isk] float NULL, [a_isk1] float NULL, [a_isk2] float NULL, [a_isk3] float NULL, [a_isk4] float NULL,
    [a_isk5] float NULL, [a_isktut] float NULL, [a_kdv] float NULL, [a_kdvtut] float NULL, [a_kesin] int NULL,
    [a_masmer] int NULL, [a_masraf] float NULL, [a_masyer] int NULL, [a_mik] float NULL, [a_oivt] float NULL,
    [a_oivy] float NULL, [a_otv] float NULL, [a_otvtut] float NULL, [a_perid] int NULL, [a_refsira] int NULL,
    [a_sbrm] nvarchar(30) NULL, [a_sbrmcrp] float NULL, [a_sbrmfiy] float NULL, [a_sbrmmik] float NULL,
    [a_sirano] int NULL, [a_stok_id] int NULL, [a_sube_id] int NULL, [a_tarih] datetime NULL, [a_tutar] float NULL,
    PRIMARY KEY ([a_tur], [a_id], [a_sira]))
GO
CREATE TABLE [dbo].[tbl_001_01_stkgmas] (
    [a_tur] int NOT NULL, [a_id] int NOT NULL, [a_ack] nvarchar(100) NULL, [a_adresid] int NULL, [a_ambar_id] int NULL,
    [a_bloke] int NULL, [a_bno] nvarchar(50) NULL, [a_cari_id] int NULL, [a_cdate] datetime NULL,
    [a_ciktur] nvarchar(20) NULL, [a_ctime] datetime NULL, [a_cuser] int NULL, [a_did] int NULL, [a_dkatur] int NULL,
    [a_dkayer] int NULL, [a_dkur] float NULL, [a_dtaksay] int NULL, [a_dtut] float NULL, [a_efat] int NULL,
    [a_fadres1] nvarchar(50) NULL, [a_fadres2] nvarchar(50) NULL, [a_fattur] int NULL, [a_fcari] nvarchar(50) NULL,
    [a_fl_id] int NULL, [a_fvda] nvarchar(50) NULL, [a_fvno] nvarchar(50) NULL, [a_giskonto] float NULL,
    [a_harpuan] float NULL, [a_indirtop] float NULL, [a_irsaliye] nvarchar(50) NULL, [a_irsaliyetar] datetime NULL,
    [a_isktop] float NULL, [a_ka] nvarchar(1) NULL, [a_kalisktop] float NULL, [a_katur] int NULL, [a_kayer] int NULL,
    [a_kdvtevora] float NULL, [a_kdvtevtut] float NULL, [a_kdvtop] float NULL, [a_kdvyuv] float NULL, [a_kesin] int NULL,
    [a_kod] nvarchar(50) NULL, [a_komtut] float NULL, [a_masraftop] float NULL, [a_mdate] datetime NULL,
    [a_mtime] datetime NULL, [a_muser] int NULL, [a_oivt] float NULL, [a_oplan_id] int NULL, [a_otvtop] float NULL,
    [a_personel] int NULL, [a_sipno] nvarchar(50) NULL, [a_sube_id] int NULL, [a_taksay] int NULL,
    [a_tarih] datetime NULL, [a_tuttop] float NULL, [a_vadetarihi] datetime NULL, [a_var_id] int NULL,
    [a_yer] nvarchar(50) NULL, [a_yerid] int NULL, [a_yertur] int NULL, [a_yurtdisi] int NULL,
    PRIMARY KEY ([a_tur], [a_id]))
GO
CREATE TABLE [dbo].[tbl_001_01_stkgdet] (
    [a_tur] int NOT NULL, [a_id] int NOT NULL, [a_sira] int NOT NULL, [a_ack] nvarchar(100) NULL, [a_ambar_id] int NULL,
    [a_asorti_id] int NULL, [a_asorti_mik] int NULL, [a_atar] datetime NULL, [a_barkod] nvarchar(100) NULL,
    [a_bloke] int NULL, [a_brmfiy] float NULL, [a_cari_id] int NULL, [a_did] int NULL, [a_dkur] float NULL,
    [a_dtut] float NULL, [a_durum] nvarchar(30) NULL, [a_fateh] nvarchar(5) NULL, [a_fatfiyat] float NULL,
    [a_fatid] int NULL, [a_fattur] int NULL, [a_gsisko] float NULL, [a_gsiskt] float NULL, [a_indirim] float NULL,
    [a_isk] float NULL, [a_isk1] float NULL, [a_isk2] float NULL, [a_isk3] float NULL, [a_isk4] float NULL,
    [a_isk5] float NULL, [a_isktut] float NULL, [a_kdv] float NULL, [a_kdvtut] float NULL, [a_kesin] int NULL,
    [a_masmer] int NULL, [a_masraf] float NULL, [a_masyer] int NULL, [a_mik] float NULL, [a_oivt] float NULL,
    [a_oivy] float NULL, [a_otv] float NULL, [a_otvtut] float NULL, [a_perid] int NULL, [a_refsira] int NULL,
    [a_sbrm] nvarchar(30) NULL, [a_sbrmcrp] float NULL, [a_sbrmfiy] float NULL, [a_sbrmmik] float NULL,
    [a_sirano] int NULL, [a_stok_id] int NULL, [a_sube_id] int NULL, [a_tarih] datetime NULL, [a_tutar] float NULL,
    PRIMARY KEY ([a_tur], [a_id], [a_sira]))
GO
CREATE TABLE [dbo].[tbl_001_01_stkhmas] (
    [a_tur] int NOT NULL, [a_id] int NOT NULL, [a_ack] nvarchar(100) NULL, [a_adresid] int NULL, [a_ambar_id] int NULL,
    [a_bloke] int NULL, [a_bno] nvarchar(50) NULL, [a_cari_id] int NULL, [a_cdate] datetime NULL,
    [a_ciktur] nvarchar(20) NULL, [a_ctime] datetime NULL, [a_cuser] int NULL, [a_did] int NULL, [a_dkatur] int NULL,
    [a_dkayer] int NULL, [a_dkur] float NULL, [a_dtaksay] int NULL, [a_dtut] float NULL, [a_efat] int NULL,
    [a_fadres1] nvarchar(50) NULL, [a_fadres2] nvarchar(50) NULL, [a_fattur] int NULL, [a_fcari] nvarchar(50) NULL,
    [a_fl_id] int NULL, [a_fvda] nvarchar(50) NULL, [a_fvno] nvarchar(50) NULL, [a_gc] nvarchar(1) NULL,
    [a_giskonto] float NULL, [a_harpuan] float NULL, [a_indirtop] float NULL, [a_irsaliye] nvarchar(50) NULL,
    [a_irsaliyetar] datetime NULL, [a_isktop] float NULL, [a_ka] nvarchar(1) NULL, [a_kalisktop] float NULL,
    [a_katur] int NULL, [a_kayer] int NULL, [a_kdvtevora] float NULL, [a_kdvtevtut] float NULL, [a_kdvtop] float NULL,
    [a_kdvyuv] float NULL, [a_kesin] int NULL, [a_kod] nvarchar(50) NULL, [a_komtut] float NULL,
    [a_masraftop] float NULL, [a_mdate] datetime NULL, [a_mtime] datetime NULL, [a_muser] int NULL, [a_oivt] float NULL,
    [a_oplan_id] int NULL, [a_otvtop] float NULL, [a_personel] int NULL, [a_sipno] nvarchar(50) NULL,
    [a_sube_id] int NULL, [a_taksay] int NULL, [a_tarih] datetime NULL, [a_tuttop] float NULL,
    [a_vadetarihi] datetime NULL, [a_var_id] int NULL, [a_yer] nvarchar(50) NULL, [a_yerid] int NULL,
    [a_yertur] int NULL, [a_yurtdisi] int NULL, PRIMARY KEY ([a_tur], [a_id]))
GO
CREATE TABLE [dbo].[tbl_001_01_stkhdet] (
    [a_tur] int NOT NULL, [a_id] int NOT NULL, [a_sira] int NOT NULL, [a_ack] nvarchar(100) NULL, [a_ambar_id] int NULL,
    [a_asorti_id] int NULL, [a_asorti_mik] int NULL, [a_atar] datetime NULL, [a_barkod] nvarchar(100) NULL,
    [a_bloke] int NULL, [a_brmfiy] float NULL, [a_cari_id] int NULL, [a_did] int NULL, [a_dkur] float NULL,
    [a_dtut] float NULL, [a_durum] nvarchar(30) NULL, [a_fateh] nvarchar(5) NULL, [a_fatfiyat] float NULL,
    [a_fatid] int NULL, [a_fattur] int NULL, [a_gc] nvarchar(1) NULL, [a_gsisko] float NULL, [a_gsiskt] float NULL,
    [a_indirim] float NULL, [a_isk] float NULL, [a_isk1] float NULL, [a_isk2] float NULL, [a_isk3] float NULL,
    [a_isk4] float NULL, [a_isk5] float NULL, [a_isktut] float NULL, [a_kdv] float NULL, [a_kdvtut] float NULL,
    [a_kesin] int NULL, [a_masmer] int NULL, [a_masraf] float NULL, [a_masyer] int NULL, [a_mik] float NULL,
    [a_oivt] float NULL, [a_oivy] float NULL, [a_otv] float NULL, [a_otvtut] float NULL, [a_perid] int NULL,
    [a_refsira] int NULL, [a_sbrm] nvarchar(30) NULL, [a_sbrmcrp] float NULL, [a_sbrmfiy] float NULL,
    [a_sbrmmik] float NULL, [a_sirano] int NULL, [a_stok_id] int NULL, [a_sube_id] int NULL, [a_tarih] datetime NULL,
    [a_tutar] float NULL, PRIMARY KEY ([a_tur], [a_id], [a_sira]))
GO
CREATE TABLE [dbo].[tbl_001_01_sipmas] (
    [a_tur] int NOT NULL, [a_id] int NOT NULL, [a_ack] nvarchar(100) NULL, [a_ambar_id] int NULL, [a_bloke] int NULL,
    [a_bno] nvarchar(50) NULL, [a_cambar_id] int NULL, [a_cari_id] int NULL, [a_cdate] datetime NULL,
    [a_ctime] datetime NULL, [a_cuser] int NULL, [a_cyansit] int NULL, [a_did] int NULL, [a_dkur] float NULL,
    [a_dtut] float NULL, [a_fadres1] nvarchar(50) NULL, [a_fadres2] nvarchar(50) NULL, [a_fcari] nvarchar(50) NULL,
    [a_fl_id] int NULL, [a_fvda] nvarchar(50) NULL, [a_fvno] nvarchar(50) NULL, [a_gelsip] int NULL,
    [a_giskonto] float NULL, [a_is_ambsek] int NULL, [a_is_naksek] int NULL, [a_is_odesek] int NULL,
    [a_is_sevsek] int NULL, [a_isktop] float NULL, [a_kalisktop] float NULL, [a_kapat] int NULL,
    [a_kdvtevora] float NULL, [a_kdvtevtut] float NULL, [a_kdvtop] float NULL, [a_kesin] int NULL,
    [a_kod] nvarchar(50) NULL, [a_kur_guncelle] int NULL, [a_mdate] datetime NULL, [a_mtime] datetime NULL,
    [a_muser] int NULL, [a_sadres1] nvarchar(100) NULL, [a_sadres2] nvarchar(100) NULL, [a_scari] nvarchar(100) NULL,
    [a_sip_aktarim] int NULL, [a_sipaltur] int NULL, [a_sube_id] int NULL, [a_svda] nvarchar(100) NULL,
    [a_svno] nvarchar(100) NULL, [a_syansit] int NULL, [a_tah_bnk] int NULL, [a_tah_kup] float NULL,
    [a_tah_tak] int NULL, [a_tah_tur] int NULL, [a_tah_tut] float NULL, [a_tarih] datetime NULL,
    [a_teslim] datetime NULL, [a_tuttop] float NULL, [a_vadetarihi] datetime NULL, [a_webonay] int NULL,
    [a_websipid] int NULL, [a_yer] nvarchar(50) NULL, [a_yerid] int NULL, [a_yertur] int NULL,
    PRIMARY KEY ([a_tur], [a_id]))
GO
CREATE TABLE [dbo].[tbl_001_01_sipdet] (
    [a_tur] int NOT NULL, [a_id] int NOT NULL, [a_sira] int NOT NULL, [a_ack] nvarchar(100) NULL, [a_akcari_id] int NULL,
    [a_ambar_id] int NULL, [a_asorti_id] int NULL, [a_asorti_mik] int NULL, [a_atar] datetime NULL,
    [a_barkod] nvarchar(100) NULL, [a_bloke] int NULL, [a_brmfiy] float NULL, [a_cari_id] int NULL, [a_did] int NULL,
    [a_diger] nvarchar(100) NULL, [a_dkur] float NULL, [a_dtut] float NULL, [a_durum] nvarchar(30) NULL,
    [a_ebat] nvarchar(100) NULL, [a_gsisko] float NULL, [a_gsiskt] float NULL, [a_indirim] float NULL,
    [a_isk] float NULL, [a_isk1] float NULL, [a_isk2] float NULL, [a_isk3] float NULL, [a_isk4] float NULL,
    [a_isk5] float NULL, [a_isktut] float NULL, [a_kagit] nvarchar(100) NULL, [a_kapamik] float NULL, [a_kdv] float NULL,
    [a_kdvtut] float NULL, [a_kesin] int NULL, [a_keski] nvarchar(100) NULL, [a_mik] float NULL,
    [a_mucellit] nvarchar(100) NULL, [a_perid] int NULL, [a_recete_id] int NULL, [a_refsira] int NULL,
    [a_reftur] int NULL, [a_renk] nvarchar(100) NULL, [a_sbrm] nvarchar(30) NULL, [a_sbrmcrp] float NULL,
    [a_sbrmfiy] float NULL, [a_sbrmmik] float NULL, [a_selefon] nvarchar(100) NULL, [a_sip_aktarim] int NULL,
    [a_sirano] int NULL, [a_stok_id] int NULL, [a_sube_id] int NULL, [a_tarih] datetime NULL, [a_tel] nvarchar(100) NULL,
    [a_teslim] datetime NULL, [a_tutar] float NULL, [a_yapistirma] nvarchar(100) NULL,
    PRIMARY KEY ([a_tur], [a_id], [a_sira]))
GO
CREATE TABLE [dbo].[tbl_001_01_sipbag] (
    [a_fisid] int NULL, [a_fissira] int NULL, [a_fistur] int NULL, [a_sipid] int NULL, [a_sipsira] int NULL,
    [a_siptur] int NULL)
GO
CREATE TABLE [dbo].[tbl_001_01_nakitgc] (
    [a_tur] int NOT NULL, [a_id] int NOT NULL, [a_ack] nvarchar(max) NULL, [a_banka_id] int NULL,
    [a_belgeno] nvarchar(100) NULL, [a_bloke] int NULL, [a_cari_id] int NULL, [a_cdate] datetime NULL,
    [a_cka] nvarchar(100) NULL, [a_ckasa_id] int NULL, [a_ctime] datetime NULL, [a_cuser] int NULL, [a_did] int NULL,
    [a_dkur] float NULL, [a_dtut] float NULL, [a_gc] nvarchar(1) NULL, [a_hplan_id] int NULL,
    [a_islemno] nvarchar(100) NULL, [a_kasa_id] int NULL, [a_kkt_komy] float NULL, [a_kkt_mas] int NULL,
    [a_masmer] int NULL, [a_masyer] int NULL, [a_mdate] datetime NULL, [a_mebla] float NULL, [mf_id] int NULL,
    [mf_tur] int NULL, [a_mtime] datetime NULL, [a_muser] int NULL, [a_odenen] float NULL, [a_odid] int NULL,
    [a_odyer] nvarchar(100) NULL, [a_personel_id] int NULL, [a_ref_id] int NULL, [a_sube_id] int NULL,
    [a_taksay] int NULL, [a_tarih] datetime NULL, [a_tektal] int NULL, [a_tip] nvarchar(100) NULL,
    [a_ttarih] datetime NULL, [a_var_id] int NULL, [a_vtarih] datetime NULL, [a_yer] nvarchar(100) NULL,
    [a_yerid] int NULL, [a_yertur] int NULL, PRIMARY KEY ([a_tur], [a_id]))
GO
CREATE TABLE [dbo].[tbl_001_01_faturakapat] (
    [a_ftur] int NOT NULL, [a_fid] int NOT NULL, [a_sira] int NOT NULL, [a_ack] nvarchar(max) NULL, [a_cihazid] int NULL,
    [a_cstur] nvarchar(100) NULL, [a_eid] int NULL, [a_etur] int NULL, [a_evrak] nvarchar(100) NULL,
    [a_masterid] int NULL, [a_refid] int NULL, [a_tarih] datetime NULL, [a_tutar] float NULL,
    PRIMARY KEY ([a_ftur], [a_fid], [a_sira]))
GO
CREATE TABLE [dbo].[tbl_001_01_takdet] (
    [a_borcu] float NULL, [a_cari] int NULL, [a_gun] int NULL, [a_id] int NULL, [a_odenen] float NULL,
    [a_pesinat] float NULL, [a_sira] int NULL, [a_tbtarih] datetime NULL, [a_ttarih] datetime NULL, [a_tur] int NULL,
    [a_tutar] float NULL, [a_vadefark] float NULL)
GO
CREATE TABLE [dbo].[tbl_001_01_mustahsil] (
    [a_bagkuroran] float NULL, [a_bagkurtutar] float NULL, [a_id] int NULL, [a_meraoran] float NULL,
    [a_meratutar] float NULL, [a_stopajoran] float NULL, [a_stopajtutar] float NULL, [a_toplam] float NULL,
    [a_tur] int NULL)
GO
CREATE TABLE [dbo].[tbl_001_01_gidermakbuz] (
    [a_id] int NULL, [a_oran1] float NULL, [a_oran2] float NULL, [a_toplam] float NULL, [a_tur] int NULL,
    [a_tutar1] float NULL, [a_tutar2] float NULL)
GO
CREATE TABLE [dbo].[tbl_001_01_nots] (
    [a_id] int NULL, [a_tur] int NULL)
GO
CREATE TABLE [dbo].[tbl_001_01_maxid] (
    [a_id] int NOT NULL, [a_adi] nvarchar(100) NULL, [a_deger] int NULL, [a_gc] nvarchar(1) NULL,
    [a_kod] nvarchar(100) NULL, [a_max] int NULL, [a_sablon] nvarchar(100) NULL, [a_tur] nvarchar(100) NULL,
    PRIMARY KEY ([a_id]))
GO
CREATE TABLE [dbo].[tbl_user] (
    [a_id] int NOT NULL, [a_adi] nvarchar(100) NULL, [a_afbno] nvarchar(100) NULL, [a_afbseri] nvarchar(100) NULL,
    [a_bankaid] int NULL, [a_bbkod] nvarchar(100) NULL, [a_bloke] int NULL, [a_cdate] datetime NULL,
    [a_cduzelt] nvarchar(100) NULL, [a_cekler] nvarchar(100) NULL, [a_csiler] nvarchar(100) NULL,
    [a_ctime] datetime NULL, [a_cuser] int NULL, [a_depoid] int NULL, [a_ffiyat] nvarchar(100) NULL,
    [a_firma_id] int NULL, [a_fisk] nvarchar(100) NULL, [a_fkdv] nvarchar(100) NULL, [a_frmdiz] nvarchar(255) NULL,
    [a_grpid] int NULL, [a_ifiyat] nvarchar(100) NULL, [a_iisk] nvarchar(100) NULL, [a_ikdv] nvarchar(100) NULL,
    [a_kasaid] int NULL, [a_kod] nvarchar(100) NULL, [a_mdate] datetime NULL, [a_mtime] datetime NULL,
    [a_muser] int NULL, [a_onay] nvarchar(100) NULL, [a_otoyedek] nvarchar(100) NULL, [a_perid] int NULL,
    [a_prnbas] nvarchar(100) NULL, [a_prnson] nvarchar(100) NULL, [a_rip] nvarchar(100) NULL,
    [a_sduzelt] nvarchar(100) NULL, [a_sekler] nvarchar(100) NULL, [a_sfbno] nvarchar(100) NULL,
    [a_sfbseri] nvarchar(100) NULL, [a_sfiyon] int NULL, [a_sibno] nvarchar(100) NULL, [a_sibseri] nvarchar(100) NULL,
    [a_sifre] nvarchar(100) NULL, [a_silme] nvarchar(100) NULL, [a_sipbno] nvarchar(100) NULL,
    [a_sipseri] nvarchar(100) NULL, [a_ssiler] nvarchar(100) NULL, [a_sube_id] int NULL, [a_tebno] nvarchar(100) NULL,
    [a_tebseri] nvarchar(100) NULL, [a_tipi] int NULL, [a_uyar] nvarchar(100) NULL, [a_yedekfiyat] nvarchar(100) NULL,
    PRIMARY KEY ([a_id]))
GO
CREATE TABLE [dbo].[tbl_userfrm] (
    [a_afbno] nvarchar(100) NULL, [a_afbseri] nvarchar(100) NULL, [a_bankaid] int NULL, [a_bbkod] nvarchar(100) NULL,
    [a_cduzelt] nvarchar(100) NULL, [a_cekler] nvarchar(100) NULL, [a_csiler] nvarchar(100) NULL,
    [a_degbank] nvarchar(100) NULL, [a_degdepo] nvarchar(100) NULL, [a_degdevir] nvarchar(100) NULL,
    [a_degkasa] nvarchar(100) NULL, [a_degsube] nvarchar(100) NULL, [a_degtari] nvarchar(100) NULL, [a_depoid] int NULL,
    [a_ffiyat] nvarchar(100) NULL, [a_firma] int NULL, [a_fisk] nvarchar(100) NULL, [a_fkdv] nvarchar(100) NULL,
    [a_frmdiz] nvarchar(255) NULL, [a_ifiyat] nvarchar(100) NULL, [a_iisk] nvarchar(100) NULL,
    [a_ikdv] nvarchar(100) NULL, [a_kasaid] int NULL, [a_onay] nvarchar(100) NULL, [a_onaylar] nvarchar(100) NULL,
    [a_otoyedek] nvarchar(100) NULL, [a_perid] int NULL, [a_prnbas] nvarchar(100) NULL, [a_prnson] nvarchar(100) NULL,
    [a_sduzelt] nvarchar(100) NULL, [a_sekler] nvarchar(100) NULL, [a_sfbno] nvarchar(100) NULL,
    [a_sfbseri] nvarchar(100) NULL, [a_sfisbno] nvarchar(100) NULL, [a_sfisseri] nvarchar(100) NULL, [a_sfiyon] int NULL,
    [a_sibno] nvarchar(100) NULL, [a_sibseri] nvarchar(100) NULL, [a_silme] nvarchar(100) NULL,
    [a_sipbno] nvarchar(100) NULL, [a_sipseri] nvarchar(100) NULL, [a_ssiler] nvarchar(100) NULL, [a_sube_id] int NULL,
    [a_tebno] nvarchar(100) NULL, [a_tebseri] nvarchar(100) NULL, [a_userid] int NULL, [a_uyar] nvarchar(100) NULL,
    [a_yedekfiyat] nvarchar(100) NULL)
GO
CREATE TABLE [dbo].[tbl_user_grp] (
    [a_id] int NOT NULL, [a_tur] int NULL, PRIMARY KEY ([a_id]))
GO
CREATE TABLE [dbo].[tbl_user_not] (
    [a_id] int NOT NULL, [a_firma] int NULL, [a_not] nvarchar(max) NULL, [a_saat] int NULL, [a_tarih] datetime NULL,
    [a_userid] int NULL, [a_tip] int NULL, [a_evtur] int NULL, [a_evid] int NULL, PRIMARY KEY ([a_id]))
GO
CREATE TABLE [dbo].[tbl_dovkur] (
    [a_did] int NULL, [a_spalis] float NULL, [a_tarih] datetime NULL)
GO
CREATE TABLE [dbo].[tbl_jettanim] (
    [a_id] int NOT NULL, [a_adi] nvarchar(100) NULL, [a_deg] nvarchar(100) NULL, PRIMARY KEY ([a_id]))
GO
CREATE TABLE [dbo].[ZMX_001_P_24] (
    [a_id] int IDENTITY(1,1) NOT NULL, [a_tur] int NULL)
GO

-- Tables that only the helper module (eyazdll4 / bririrex) reads or writes.
CREATE TABLE [dbo].[tbl_001_parametre] (
    [a_sube_id] int NOT NULL, [a_kod] nvarchar(10) NOT NULL, [a_deg] nvarchar(255) NULL, PRIMARY KEY ([a_sube_id], [a_kod]))
GO
CREATE TABLE [dbo].[tbl_001_sayac] (
    [a_tablo] nvarchar(100) NOT NULL, [a_tur] int NOT NULL, [a_deger] int NULL, PRIMARY KEY ([a_tablo], [a_tur]))
GO
CREATE TABLE [dbo].[tbl_sozluk] (
    [a_turkce] nvarchar(500) NOT NULL, [a_english] nvarchar(500) NULL, [a_german] nvarchar(500) NULL,
    [a_french] nvarchar(500) NULL, [a_russian] nvarchar(500) NULL, [a_flameng] nvarchar(500) NULL,
    [a_farsca] nvarchar(500) NULL, [a_cince] nvarchar(500) NULL, [a_arapca] nvarchar(500) NULL,
    [a_japonca] nvarchar(500) NULL, [a_italyan] nvarchar(500) NULL, [a_ispanyol] nvarchar(500) NULL,
    [a_azeri] nvarchar(500) NULL, PRIMARY KEY ([a_turkce]))
GO
CREATE TABLE [dbo].[tbl_001_sillog] (
    [a_modul] nvarchar(100) NULL, [a_islem] nvarchar(50) NULL, [a_tur] int NULL, [a_evid] int NULL,
    [a_kod] nvarchar(50) NULL, [a_bno] nvarchar(50) NULL, [a_turadi] nvarchar(100) NULL, [a_ack] nvarchar(max) NULL,
    [a_cuser] int NULL, [a_tarih] datetime NULL)
GO
CREATE TABLE [dbo].[tbl_efatura] (
    [a_vkn] nvarchar(11) NOT NULL, [a_tarih] datetime NULL, PRIMARY KEY ([a_vkn]))
GO
CREATE TABLE [dbo].[tbl_001_eticaretuye] (
    [a_tip] int NOT NULL, [a_ref_id] int NOT NULL, PRIMARY KEY ([a_tip], [a_ref_id]))
GO
-- Price protocols, route step 6 of X_Fiyat_Bilgi.X_Fiyat_Getir (StoreProcedure_Cagir): one procedure per kind of
-- match, tried from the most specific. Each returns the protocols of type @Tur valid on the day (@BTarih = @STarih) in
-- branch @Sube_ID (0: any). A group that the caller leaves out when empty defaults to NULL and matches nothing; a
-- protocol of stock groups 1..N has its groups after N empty.
CREATE PROCEDURE [dbo].[Stok_Cari_ID_001] @Tur nvarchar(100), @BTarih datetime, @STarih datetime, @Sube_ID int,
    @Stok_ID int, @Cari_ID int
AS
SELECT mas.a_id, mas.a_fiyat, mas.a_fiypol, mas.a_isk, mas.a_isk1, mas.a_isk2, mas.a_isk3, mas.a_isk4, mas.a_isk5
FROM tbl_001_stokfiypro AS mas INNER JOIN tbl_001_stokfiyprosube AS sube ON mas.a_id = sube.a_pro_id
WHERE mas.a_tur = @Tur AND mas.a_btarih <= @BTarih AND mas.a_starih >= @STarih
    AND (@Sube_ID = 0 OR sube.a_sube_id = @Sube_ID) AND mas.a_tumcari = 0 AND mas.a_tumstok = 0
    AND mas.a_stok_id = @Stok_ID AND mas.a_cari_id = @Cari_ID
GO
CREATE PROCEDURE [dbo].[CariGrp_StokID_001] @Tur nvarchar(100), @BTarih datetime, @STarih datetime, @Sube_ID int,
    @Stok_ID int, @Cari_Grp nvarchar(100) = NULL
AS
SELECT mas.a_id, mas.a_fiyat, mas.a_fiypol, mas.a_isk, mas.a_isk1, mas.a_isk2, mas.a_isk3, mas.a_isk4, mas.a_isk5
FROM tbl_001_stokfiypro AS mas INNER JOIN tbl_001_stokfiyprosube AS sube ON mas.a_id = sube.a_pro_id
WHERE mas.a_tur = @Tur AND mas.a_btarih <= @BTarih AND mas.a_starih >= @STarih
    AND (@Sube_ID = 0 OR sube.a_sube_id = @Sube_ID) AND mas.a_tumcari = 0 AND mas.a_tumstok = 0
    AND mas.a_stok_id = @Stok_ID AND mas.a_cgrup = @Cari_Grp
GO
CREATE PROCEDURE [dbo].[CariID_StokGrup4_001] @Tur nvarchar(100), @BTarih datetime, @STarih datetime, @Sube_ID int,
    @Stok_Grup1 nvarchar(100) = NULL, @Stok_Grup2 nvarchar(100) = NULL, @Stok_Grup3 nvarchar(100) = NULL,
    @Stok_Grup4 nvarchar(100) = NULL, @Cari_ID int
AS
SELECT mas.a_id, mas.a_fiyat, mas.a_fiypol, mas.a_isk, mas.a_isk1, mas.a_isk2, mas.a_isk3, mas.a_isk4, mas.a_isk5
FROM tbl_001_stokfiypro AS mas INNER JOIN tbl_001_stokfiyprosube AS sube ON mas.a_id = sube.a_pro_id
WHERE mas.a_tur = @Tur AND mas.a_btarih <= @BTarih AND mas.a_starih >= @STarih
    AND (@Sube_ID = 0 OR sube.a_sube_id = @Sube_ID) AND mas.a_tumcari = 0 AND mas.a_tumstok = 0
    AND mas.a_grup1 = @Stok_Grup1 AND mas.a_grup2 = @Stok_Grup2 AND mas.a_grup3 = @Stok_Grup3
    AND mas.a_grup4 = @Stok_Grup4 AND mas.a_cari_id = @Cari_ID
GO
CREATE PROCEDURE [dbo].[CariID_StokGrup3_001] @Tur nvarchar(100), @BTarih datetime, @STarih datetime, @Sube_ID int,
    @Stok_Grup1 nvarchar(100) = NULL, @Stok_Grup2 nvarchar(100) = NULL, @Stok_Grup3 nvarchar(100) = NULL, @Cari_ID int
AS
SELECT mas.a_id, mas.a_fiyat, mas.a_fiypol, mas.a_isk, mas.a_isk1, mas.a_isk2, mas.a_isk3, mas.a_isk4, mas.a_isk5
FROM tbl_001_stokfiypro AS mas INNER JOIN tbl_001_stokfiyprosube AS sube ON mas.a_id = sube.a_pro_id
WHERE mas.a_tur = @Tur AND mas.a_btarih <= @BTarih AND mas.a_starih >= @STarih
    AND (@Sube_ID = 0 OR sube.a_sube_id = @Sube_ID) AND mas.a_tumcari = 0 AND mas.a_tumstok = 0
    AND mas.a_grup1 = @Stok_Grup1 AND mas.a_grup2 = @Stok_Grup2 AND mas.a_grup3 = @Stok_Grup3
    AND COALESCE(mas.a_grup4, N'') = N'' AND mas.a_cari_id = @Cari_ID
GO
CREATE PROCEDURE [dbo].[CariID_StokGrup2_001] @Tur nvarchar(100), @BTarih datetime, @STarih datetime, @Sube_ID int,
    @Stok_Grup1 nvarchar(100) = NULL, @Stok_Grup2 nvarchar(100) = NULL, @Cari_ID int
AS
SELECT mas.a_id, mas.a_fiyat, mas.a_fiypol, mas.a_isk, mas.a_isk1, mas.a_isk2, mas.a_isk3, mas.a_isk4, mas.a_isk5
FROM tbl_001_stokfiypro AS mas INNER JOIN tbl_001_stokfiyprosube AS sube ON mas.a_id = sube.a_pro_id
WHERE mas.a_tur = @Tur AND mas.a_btarih <= @BTarih AND mas.a_starih >= @STarih
    AND (@Sube_ID = 0 OR sube.a_sube_id = @Sube_ID) AND mas.a_tumcari = 0 AND mas.a_tumstok = 0
    AND mas.a_grup1 = @Stok_Grup1 AND mas.a_grup2 = @Stok_Grup2 AND COALESCE(mas.a_grup3, N'') = N''
    AND COALESCE(mas.a_grup4, N'') = N'' AND mas.a_cari_id = @Cari_ID
GO
CREATE PROCEDURE [dbo].[CariID_StokGrup1_001] @Tur nvarchar(100), @BTarih datetime, @STarih datetime, @Sube_ID int,
    @Stok_Grup1 nvarchar(100) = NULL, @Cari_ID int
AS
SELECT mas.a_id, mas.a_fiyat, mas.a_fiypol, mas.a_isk, mas.a_isk1, mas.a_isk2, mas.a_isk3, mas.a_isk4, mas.a_isk5
FROM tbl_001_stokfiypro AS mas INNER JOIN tbl_001_stokfiyprosube AS sube ON mas.a_id = sube.a_pro_id
WHERE mas.a_tur = @Tur AND mas.a_btarih <= @BTarih AND mas.a_starih >= @STarih
    AND (@Sube_ID = 0 OR sube.a_sube_id = @Sube_ID) AND mas.a_tumcari = 0 AND mas.a_tumstok = 0
    AND mas.a_grup1 = @Stok_Grup1 AND COALESCE(mas.a_grup2, N'') = N'' AND COALESCE(mas.a_grup3, N'') = N''
    AND COALESCE(mas.a_grup4, N'') = N'' AND mas.a_cari_id = @Cari_ID
GO
CREATE PROCEDURE [dbo].[CariGrup_StokGrup4_001] @Tur nvarchar(100), @BTarih datetime, @STarih datetime, @Sube_ID int,
    @Stok_Grup1 nvarchar(100) = NULL, @Stok_Grup2 nvarchar(100) = NULL, @Stok_Grup3 nvarchar(100) = NULL,
    @Stok_Grup4 nvarchar(100) = NULL, @Cari_Grup nvarchar(100) = NULL
AS
SELECT mas.a_id, mas.a_fiyat, mas.a_fiypol, mas.a_isk, mas.a_isk1, mas.a_isk2, mas.a_isk3, mas.a_isk4, mas.a_isk5
FROM tbl_001_stokfiypro AS mas INNER JOIN tbl_001_stokfiyprosube AS sube ON mas.a_id = sube.a_pro_id
WHERE mas.a_tur = @Tur AND mas.a_btarih <= @BTarih AND mas.a_starih >= @STarih
    AND (@Sube_ID = 0 OR sube.a_sube_id = @Sube_ID) AND mas.a_tumcari = 0 AND mas.a_tumstok = 0
    AND mas.a_grup1 = @Stok_Grup1 AND mas.a_grup2 = @Stok_Grup2 AND mas.a_grup3 = @Stok_Grup3
    AND mas.a_grup4 = @Stok_Grup4 AND mas.a_cgrup = @Cari_Grup
GO
CREATE PROCEDURE [dbo].[CariGrup_StokGrup3_001] @Tur nvarchar(100), @BTarih datetime, @STarih datetime, @Sube_ID int,
    @Stok_Grup1 nvarchar(100) = NULL, @Stok_Grup2 nvarchar(100) = NULL, @Stok_Grup3 nvarchar(100) = NULL,
    @Cari_Grup nvarchar(100) = NULL
AS
SELECT mas.a_id, mas.a_fiyat, mas.a_fiypol, mas.a_isk, mas.a_isk1, mas.a_isk2, mas.a_isk3, mas.a_isk4, mas.a_isk5
FROM tbl_001_stokfiypro AS mas INNER JOIN tbl_001_stokfiyprosube AS sube ON mas.a_id = sube.a_pro_id
WHERE mas.a_tur = @Tur AND mas.a_btarih <= @BTarih AND mas.a_starih >= @STarih
    AND (@Sube_ID = 0 OR sube.a_sube_id = @Sube_ID) AND mas.a_tumcari = 0 AND mas.a_tumstok = 0
    AND mas.a_grup1 = @Stok_Grup1 AND mas.a_grup2 = @Stok_Grup2 AND mas.a_grup3 = @Stok_Grup3
    AND COALESCE(mas.a_grup4, N'') = N'' AND mas.a_cgrup = @Cari_Grup
GO
CREATE PROCEDURE [dbo].[CariGrup_StokGrup2_001] @Tur nvarchar(100), @BTarih datetime, @STarih datetime, @Sube_ID int,
    @Stok_Grup1 nvarchar(100) = NULL, @Stok_Grup2 nvarchar(100) = NULL, @Cari_Grup nvarchar(100) = NULL
AS
SELECT mas.a_id, mas.a_fiyat, mas.a_fiypol, mas.a_isk, mas.a_isk1, mas.a_isk2, mas.a_isk3, mas.a_isk4, mas.a_isk5
FROM tbl_001_stokfiypro AS mas INNER JOIN tbl_001_stokfiyprosube AS sube ON mas.a_id = sube.a_pro_id
WHERE mas.a_tur = @Tur AND mas.a_btarih <= @BTarih AND mas.a_starih >= @STarih
    AND (@Sube_ID = 0 OR sube.a_sube_id = @Sube_ID) AND mas.a_tumcari = 0 AND mas.a_tumstok = 0
    AND mas.a_grup1 = @Stok_Grup1 AND mas.a_grup2 = @Stok_Grup2 AND COALESCE(mas.a_grup3, N'') = N''
    AND COALESCE(mas.a_grup4, N'') = N'' AND mas.a_cgrup = @Cari_Grup
GO
CREATE PROCEDURE [dbo].[CariGrup_StokGrup1_001] @Tur nvarchar(100), @BTarih datetime, @STarih datetime, @Sube_ID int,
    @Stok_Grup1 nvarchar(100) = NULL, @Cari_Grup nvarchar(100) = NULL
AS
SELECT mas.a_id, mas.a_fiyat, mas.a_fiypol, mas.a_isk, mas.a_isk1, mas.a_isk2, mas.a_isk3, mas.a_isk4, mas.a_isk5
FROM tbl_001_stokfiypro AS mas INNER JOIN tbl_001_stokfiyprosube AS sube ON mas.a_id = sube.a_pro_id
WHERE mas.a_tur = @Tur AND mas.a_btarih <= @BTarih AND mas.a_starih >= @STarih
    AND (@Sube_ID = 0 OR sube.a_sube_id = @Sube_ID) AND mas.a_tumcari = 0 AND mas.a_tumstok = 0
    AND mas.a_grup1 = @Stok_Grup1 AND COALESCE(mas.a_grup2, N'') = N'' AND COALESCE(mas.a_grup3, N'') = N''
    AND COALESCE(mas.a_grup4, N'') = N'' AND mas.a_cgrup = @Cari_Grup
GO
CREATE PROCEDURE [dbo].[TumStok_CariGrup_001] @Tur nvarchar(100), @BTarih datetime, @STarih datetime, @Sube_ID int,
    @Cari_Grup nvarchar(100) = NULL
AS
SELECT mas.a_id, mas.a_fiyat, mas.a_fiypol, mas.a_isk, mas.a_isk1, mas.a_isk2, mas.a_isk3, mas.a_isk4, mas.a_isk5
FROM tbl_001_stokfiypro AS mas INNER JOIN tbl_001_stokfiyprosube AS sube ON mas.a_id = sube.a_pro_id
WHERE mas.a_tur = @Tur AND mas.a_btarih <= @BTarih AND mas.a_starih >= @STarih
    AND (@Sube_ID = 0 OR sube.a_sube_id = @Sube_ID) AND mas.a_tumcari = 0 AND mas.a_tumstok = 1
    AND mas.a_cgrup = @Cari_Grup
GO
CREATE PROCEDURE [dbo].[TumCari_StokGrup4_001] @Tur nvarchar(100), @BTarih datetime, @STarih datetime, @Sube_ID int,
    @Stok_Grup1 nvarchar(100) = NULL, @Stok_Grup2 nvarchar(100) = NULL, @Stok_Grup3 nvarchar(100) = NULL,
    @Stok_Grup4 nvarchar(100) = NULL
AS
SELECT mas.a_id, mas.a_fiyat, mas.a_fiypol, mas.a_isk, mas.a_isk1, mas.a_isk2, mas.a_isk3, mas.a_isk4, mas.a_isk5
FROM tbl_001_stokfiypro AS mas INNER JOIN tbl_001_stokfiyprosube AS sube ON mas.a_id = sube.a_pro_id
WHERE mas.a_tur = @Tur AND mas.a_btarih <= @BTarih AND mas.a_starih >= @STarih
    AND (@Sube_ID = 0 OR sube.a_sube_id = @Sube_ID) AND mas.a_tumcari = 1 AND mas.a_tumstok = 0
    AND mas.a_grup1 = @Stok_Grup1 AND mas.a_grup2 = @Stok_Grup2 AND mas.a_grup3 = @Stok_Grup3
    AND mas.a_grup4 = @Stok_Grup4
GO
CREATE PROCEDURE [dbo].[TumCari_StokGrup3_001] @Tur nvarchar(100), @BTarih datetime, @STarih datetime, @Sube_ID int,
    @Stok_Grup1 nvarchar(100) = NULL, @Stok_Grup2 nvarchar(100) = NULL, @Stok_Grup3 nvarchar(100) = NULL
AS
SELECT mas.a_id, mas.a_fiyat, mas.a_fiypol, mas.a_isk, mas.a_isk1, mas.a_isk2, mas.a_isk3, mas.a_isk4, mas.a_isk5
FROM tbl_001_stokfiypro AS mas INNER JOIN tbl_001_stokfiyprosube AS sube ON mas.a_id = sube.a_pro_id
WHERE mas.a_tur = @Tur AND mas.a_btarih <= @BTarih AND mas.a_starih >= @STarih
    AND (@Sube_ID = 0 OR sube.a_sube_id = @Sube_ID) AND mas.a_tumcari = 1 AND mas.a_tumstok = 0
    AND mas.a_grup1 = @Stok_Grup1 AND mas.a_grup2 = @Stok_Grup2 AND mas.a_grup3 = @Stok_Grup3
    AND COALESCE(mas.a_grup4, N'') = N''
GO
CREATE PROCEDURE [dbo].[TumCari_StokGrup2_001] @Tur nvarchar(100), @BTarih datetime, @STarih datetime, @Sube_ID int,
    @Stok_Grup1 nvarchar(100) = NULL, @Stok_Grup2 nvarchar(100) = NULL
AS
SELECT mas.a_id, mas.a_fiyat, mas.a_fiypol, mas.a_isk, mas.a_isk1, mas.a_isk2, mas.a_isk3, mas.a_isk4, mas.a_isk5
FROM tbl_001_stokfiypro AS mas INNER JOIN tbl_001_stokfiyprosube AS sube ON mas.a_id = sube.a_pro_id
WHERE mas.a_tur = @Tur AND mas.a_btarih <= @BTarih AND mas.a_starih >= @STarih
    AND (@Sube_ID = 0 OR sube.a_sube_id = @Sube_ID) AND mas.a_tumcari = 1 AND mas.a_tumstok = 0
    AND mas.a_grup1 = @Stok_Grup1 AND mas.a_grup2 = @Stok_Grup2 AND COALESCE(mas.a_grup3, N'') = N''
    AND COALESCE(mas.a_grup4, N'') = N''
GO
CREATE PROCEDURE [dbo].[TumCari_StokGrup1_001] @Tur nvarchar(100), @BTarih datetime, @STarih datetime, @Sube_ID int,
    @Stok_Grup1 nvarchar(100) = NULL
AS
SELECT mas.a_id, mas.a_fiyat, mas.a_fiypol, mas.a_isk, mas.a_isk1, mas.a_isk2, mas.a_isk3, mas.a_isk4, mas.a_isk5
FROM tbl_001_stokfiypro AS mas INNER JOIN tbl_001_stokfiyprosube AS sube ON mas.a_id = sube.a_pro_id
WHERE mas.a_tur = @Tur AND mas.a_btarih <= @BTarih AND mas.a_starih >= @STarih
    AND (@Sube_ID = 0 OR sube.a_sube_id = @Sube_ID) AND mas.a_tumcari = 1 AND mas.a_tumstok = 0
    AND mas.a_grup1 = @Stok_Grup1 AND COALESCE(mas.a_grup2, N'') = N'' AND COALESCE(mas.a_grup3, N'') = N''
    AND COALESCE(mas.a_grup4, N'') = N''
GO
CREATE PROCEDURE [dbo].[TumStok_CariID_001] @Tur nvarchar(100), @BTarih datetime, @STarih datetime, @Sube_ID int,
    @Cari_ID int
AS
SELECT mas.a_id, mas.a_fiyat, mas.a_fiypol, mas.a_isk, mas.a_isk1, mas.a_isk2, mas.a_isk3, mas.a_isk4, mas.a_isk5
FROM tbl_001_stokfiypro AS mas INNER JOIN tbl_001_stokfiyprosube AS sube ON mas.a_id = sube.a_pro_id
WHERE mas.a_tur = @Tur AND mas.a_btarih <= @BTarih AND mas.a_starih >= @STarih
    AND (@Sube_ID = 0 OR sube.a_sube_id = @Sube_ID) AND mas.a_tumcari = 0 AND mas.a_tumstok = 1
    AND mas.a_cari_id = @Cari_ID
GO
CREATE PROCEDURE [dbo].[TumCari_StokID_001] @Tur nvarchar(100), @BTarih datetime, @STarih datetime, @Sube_ID int,
    @Stok_ID int
AS
SELECT mas.a_id, mas.a_fiyat, mas.a_fiypol, mas.a_isk, mas.a_isk1, mas.a_isk2, mas.a_isk3, mas.a_isk4, mas.a_isk5
FROM tbl_001_stokfiypro AS mas INNER JOIN tbl_001_stokfiyprosube AS sube ON mas.a_id = sube.a_pro_id
WHERE mas.a_tur = @Tur AND mas.a_btarih <= @BTarih AND mas.a_starih >= @STarih
    AND (@Sube_ID = 0 OR sube.a_sube_id = @Sube_ID) AND mas.a_tumcari = 1 AND mas.a_tumstok = 0
    AND mas.a_stok_id = @Stok_ID
GO
CREATE PROCEDURE [dbo].[TumCari_StokGrup5_001] @Tur nvarchar(100), @BTarih datetime, @STarih datetime, @Sube_ID int,
    @Stok_Grp5 nvarchar(100)
AS
SELECT mas.a_id, mas.a_fiyat, mas.a_fiypol, mas.a_isk, mas.a_isk1, mas.a_isk2, mas.a_isk3, mas.a_isk4, mas.a_isk5
FROM tbl_001_stokfiypro AS mas INNER JOIN tbl_001_stokfiyprosube AS sube ON mas.a_id = sube.a_pro_id
WHERE mas.a_tur = @Tur AND mas.a_btarih <= @BTarih AND mas.a_starih >= @STarih
    AND (@Sube_ID = 0 OR sube.a_sube_id = @Sube_ID) AND mas.a_tumcari = 1 AND mas.a_tumstok = 0
    AND mas.a_grup5 = @Stok_Grp5 AND mas.a_grup5 <> N''
GO
CREATE PROCEDURE [dbo].[CariID_StokGrup5_001] @Tur nvarchar(100), @BTarih datetime, @STarih datetime, @Sube_ID int,
    @Stok_Grp5 nvarchar(100), @Cari_ID int
AS
SELECT mas.a_id, mas.a_fiyat, mas.a_fiypol, mas.a_isk, mas.a_isk1, mas.a_isk2, mas.a_isk3, mas.a_isk4, mas.a_isk5
FROM tbl_001_stokfiypro AS mas INNER JOIN tbl_001_stokfiyprosube AS sube ON mas.a_id = sube.a_pro_id
WHERE mas.a_tur = @Tur AND mas.a_btarih <= @BTarih AND mas.a_starih >= @STarih
    AND (@Sube_ID = 0 OR sube.a_sube_id = @Sube_ID) AND mas.a_tumcari = 0 AND mas.a_tumstok = 0
    AND mas.a_grup5 = @Stok_Grp5 AND mas.a_grup5 <> N'' AND mas.a_cari_id = @Cari_ID
GO
CREATE PROCEDURE [dbo].[CariGrup_StokGrup5_001] @Tur nvarchar(100), @BTarih datetime, @STarih datetime, @Sube_ID int,
    @Stok_Grp5 nvarchar(100), @Cari_Grp nvarchar(100)
AS
SELECT mas.a_id, mas.a_fiyat, mas.a_fiypol, mas.a_isk, mas.a_isk1, mas.a_isk2, mas.a_isk3, mas.a_isk4, mas.a_isk5
FROM tbl_001_stokfiypro AS mas INNER JOIN tbl_001_stokfiyprosube AS sube ON mas.a_id = sube.a_pro_id
WHERE mas.a_tur = @Tur AND mas.a_btarih <= @BTarih AND mas.a_starih >= @STarih
    AND (@Sube_ID = 0 OR sube.a_sube_id = @Sube_ID) AND mas.a_tumcari = 0 AND mas.a_tumstok = 0
    AND mas.a_grup5 = @Stok_Grp5 AND mas.a_grup5 <> N'' AND mas.a_cgrup = @Cari_Grp AND mas.a_cgrup <> N''
GO
