' Creates and adjusts MySQL schema objects for the update form. One method makes sure a web
' database with an inventory table exists, along with a separately named shop database and its
' prefixed tables. The other redefines a date column and drops two indexes in three master tables
' of another database. Both methods get their database names from talderexGV helpers, build each
' DDL statement by string concatenation with backtick-quoted names, and pass it with a short label
' to the form's default member. The statements go out in a fixed order, and any exception ends
' that method's sequence and goes to talderexErrorHandler.
Imports MySql.Data.MySqlClient
Imports MySql.Data.MySqlClient.MySqlException
Imports System.Text.RegularExpressions

Partial Public Class talderexDBUpdate
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Ensures the web database and its tables exist using only IF NOT EXISTS statements, so it can
    ''' run on every update without failing on objects already there. The catch is that an existing
    ''' table keeps its old definition, so editing a column list below only affects databases
    ''' created afterwards. It works in two phases: first the database from talderexDatabaseName
    ''' with the inventory table, then the database and table prefix read from the client list, with
    ''' nineteen shop tables.
    ''' </summary>
    Private Sub web_structure()
        ' One Try covers every statement, so the first exception ends the sequence and later
        ' tables are not attempted in that run. A later run starts again from the top, and the IF
        ' NOT EXISTS guards make the already created objects pass through harmlessly.
        Try
            'define a webinventory table
            Dim strDatabaseName As String, webShopDbName As String, vmTablePrefix As String


            ' The name is read once and reused both for CREATE DATABASE and to qualify the table
            ' below. It is wrapped in backticks so it may contain characters an unquoted MySQL
            ' identifier could not.
            strDatabaseName = talderexGV.talderexDatabaseName("web", False, "")

            ' The database must exist before the next statement, which qualifies the table with
            ' this database name instead of relying on a current default database. The first
            ' argument is a label built from the object name; the second is the full statement.
            ra = Me("CREATE `" & strDatabaseName & "`", "CREATE DATABASE IF NOT EXISTS `" & strDatabaseName & "`")

            ' Rows are keyed by ipwebproductid, and the unique key on productid allows only one
            ' row per product, so a second row for the same productid is rejected even with a new
            ' ipwebproductid. MySQL fills updated_at itself and refreshes it on every row change.
            ' This table uses InnoDB, while the shop tables below use MyISAM. With utf8 at up to 3
            ' bytes per character, ipwebdescription alone can take 18400 × 3 = 55200 bytes. That
            ' keeps the row under MySQL's 65535-byte limit together with the other columns, so
            ' widening it much further would exceed that limit.
            ra = Me("CREATE `web_w1_inventory`", _
                             "CREATE TABLE IF NOT EXISTS `" & strDatabaseName & "`.`web_w1_inventory` " & _
                             "(`mautono` int(10) unsigned NOT NULL DEFAULT '1', " & _
                             "`ipwebproductid` varchar(12) NOT NULL DEFAULT 'W150-000001', " & _
                             "`productautono` int(1) unsigned NOT NULL, " & _
                             "`productid` varchar(22) NOT NULL DEFAULT '0550-000001', " & _
                             "`ipwebpublished` int(1) unsigned DEFAULT '1', " & _
                             "`ipwebfeatured` int(1) unsigned DEFAULT '0', " & _
                             "`ipwebdiscontinued` int(1) unsigned DEFAULT '0', " & _
                             "`ipwebonsale` int(1) unsigned DEFAULT '0', " & _
                             "`ipwebhotoffer` int(1) unsigned DEFAULT '0', " & _
                             "`ipwebnewitem` int(1) unsigned DEFAULT '0', " & _
                             "`ipwebflag` varchar(10) NOT NULL DEFAULT '', " & _
                             "`mcounter` varchar(2) DEFAULT NULL, " & _
                             "`muser` varchar(12) DEFAULT NULL, " & _
                             "`msdate` date DEFAULT NULL, " & _
                             "`mstime` time DEFAULT NULL, " & _
                             "`updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP, " & _
                             "`ipwebdescription` varchar(18400) DEFAULT NULL, " & _
                             "PRIMARY KEY (`ipwebproductid`), " & _
                             "UNIQUE KEY `fldproductid_UNIQUE` (`productid`) " & _
                             ") ENGINE=InnoDB DEFAULT CHARSET=utf8")
            'create mysql vmart tables
            webShopDbName = talderexGV.talderexListObject(renriZa.renriZaVariables.dlistClient, "=", "Value", "W100", "WebDefaults", "dbName", "", "")
            ' Both values come from the client list entries under W100 and WebDefaults, using the
            ' keys dbName and dbSubscript. The prefix is pasted directly in front of each shop
            ' table name with no separator, so a prefix of abc_ gives abc_virtuemart_categories,
            ' and any separator must be part of the stored value. The shop database is independent
            ' of the one holding web_w1_inventory.
            vmTablePrefix = talderexGV.talderexListObject(renriZa.renriZaVariables.dlistClient, "=", "Value", "W100", "WebDefaults", "dbSubscript", "", "")
            ' Created before any shop table because every following statement qualifies its table
            ' with this name. The tables then follow in a fixed order. Each _tmp table is made
            ' with CREATE TABLE ... LIKE its base table, which copies the base table's columns,
            ' indexes and engine, so the base must come first and a _tmp statement moved above its
            ' base fails. Because of IF NOT EXISTS, an existing _tmp table is not re-copied when
            ' its base changes. The mapping tables allow each product and category, manufacturer
            ' or media pair only once, and each _en_gb table allows a slug only once.
            ra = Me("CREATE Temp Web Database", "CREATE DATABASE IF NOT EXISTS `" & webShopDbName & "`")


            '1. TABLE  - #__virtuemart_categories
            ra = Me("CREATE `" & vmTablePrefix & "virtuemart_categories`", _
                "CREATE TABLE IF NOT EXISTS `" & webShopDbName & "`.`" & vmTablePrefix & "virtuemart_categories` (" & _
                "`virtuemart_category_id` int(1) unsigned NOT NULL AUTO_INCREMENT, " & _
                "`virtuemart_vendor_id` int(1) unsigned NOT NULL DEFAULT '1' COMMENT 'BELONGS TO VENDOR', " & _
                "`category_template` varchar(128) DEFAULT NULL, " & _
                "`category_layout` varchar(64) DEFAULT NULL, " & _
                "`category_product_layout` varchar(64) DEFAULT NULL, " & _
                "`products_per_row` varchar(1) NOT NULL DEFAULT '', " & _
                "`limit_list_step` varchar(32) DEFAULT NULL, " & _
                "`limit_list_initial` smallint(1) unsigned DEFAULT '0', " & _
                "`hits` int(1) unsigned NOT NULL DEFAULT '0', " & _
                "`cat_params` varchar(15359) NOT NULL DEFAULT '', " & _
                "`metarobot` varchar(40) NOT NULL DEFAULT '', " & _
                "`metaauthor` varchar(64) NOT NULL DEFAULT '', " & _
                "`ordering` int(1) NOT NULL DEFAULT '0', " & _
                "`shared` tinyint(1) NOT NULL DEFAULT '0', " & _
                "`published` tinyint(1) NOT NULL DEFAULT '1', " & _
                "`created_on` datetime NOT NULL DEFAULT '1900-01-01 01:01:01', " & _
                "`created_by` int(1) NOT NULL DEFAULT '0', " & _
                "`modified_on` datetime NOT NULL DEFAULT '1900-01-01 01:01:01', " & _
                "`modified_by` int(1) NOT NULL DEFAULT '0', " & _
                "`locked_on` datetime NOT NULL DEFAULT '1900-01-01 01:01:01', " & _
                "`locked_by` int(1) NOT NULL DEFAULT '0', " & _
                "PRIMARY KEY (`virtuemart_category_id`), " & _
                "KEY `virtuemart_vendor_id` (`virtuemart_vendor_id`), " & _
                "KEY `published` (`published`), " & _
                "KEY `shared` (`shared`), " & _
                "KEY `ordering` (`ordering`) " & _
                ") ENGINE=MyISAM DEFAULT CHARSET=utf8 COMMENT='Product Categories are stored here'")

            '2. TABLE  - #__virtuemart_categories_en_gb
            ra = Me("CREATE `" & vmTablePrefix & "virtuemart_categories_en_gb`", _
                "CREATE TABLE IF NOT EXISTS `" & webShopDbName & "`.`" & vmTablePrefix & "virtuemart_categories_en_gb` (" & _
                  "`virtuemart_category_id` int(1) unsigned NOT NULL, " & _
                  "`category_name` varchar(180) NOT NULL DEFAULT '', " & _
                  "`category_description` varchar(19000) NOT NULL DEFAULT '', " & _
                  "`metadesc` varchar(400) NOT NULL DEFAULT '', " & _
                  "`metakey` varchar(400) NOT NULL DEFAULT '', " & _
                  "`customtitle` varchar(255) NOT NULL DEFAULT '', " & _
                  "`slug` varchar(192) NOT NULL DEFAULT '', " & _
                  "PRIMARY KEY (`virtuemart_category_id`), " & _
                  "UNIQUE KEY `slug` (`slug`) " & _
                  ") ENGINE=MyISAM DEFAULT CHARSET=utf8")

            '3. TABLE  - #__virtuemart_category_categories
            ra = Me("CREATE `" & vmTablePrefix & "virtuemart_category_categories`", _
                   "CREATE TABLE IF NOT EXISTS `" & webShopDbName & "`.`" & vmTablePrefix & "virtuemart_category_categories` (" & _
                          "`id` int(1) unsigned NOT NULL AUTO_INCREMENT, " & _
                          "`category_parent_id` int(1) unsigned NOT NULL DEFAULT '0', " & _
                          "`category_child_id` int(1) unsigned NOT NULL DEFAULT '0', " & _
                          "`ordering` int(1) NOT NULL DEFAULT '0', " & _
                          "PRIMARY KEY (`id`), " & _
                          "UNIQUE KEY `category_parent_id` (`category_parent_id`,`category_child_id`), " & _
                          "KEY `category_child_id` (`category_child_id`), " & _
                          "KEY `ordering` (`ordering`) " & _
                          ") ENGINE=MyISAM DEFAULT CHARSET=utf8 COMMENT='Category child-parent relation list'")

            '4. TABLE  - #__virtuemart_manufacturers
            ra = Me("CREATE `" & vmTablePrefix & "virtuemart_manufacturers`", _
                "CREATE TABLE IF NOT EXISTS `" & webShopDbName & "`.`" & vmTablePrefix & "virtuemart_manufacturers` (" & _
                  "`virtuemart_manufacturer_id` int(1) unsigned NOT NULL AUTO_INCREMENT, " & _
                  "`virtuemart_manufacturercategories_id` int(1) DEFAULT '0', " & _
                  "`metarobot` varchar(400) DEFAULT NULL, " & _
                  "`metaauthor` varchar(400) DEFAULT NULL, " & _
                  "`hits` int(1) unsigned NOT NULL DEFAULT '0', " & _
                  "`published` tinyint(1) NOT NULL DEFAULT '1', " & _
                  "`created_on` datetime NOT NULL DEFAULT '1900-01-01 01:01:01', " & _
                  "`created_by` int(1) NOT NULL DEFAULT '0', " & _
                  "`modified_on` datetime NOT NULL DEFAULT '1900-01-01 01:01:01', " & _
                  "`modified_by` int(1) NOT NULL DEFAULT '0', " & _
                  "`locked_on` datetime NOT NULL DEFAULT '1900-01-01 01:01:01', " & _
                  "`locked_by` int(1) NOT NULL DEFAULT '0', " & _
                  "PRIMARY KEY (`virtuemart_manufacturer_id`), " & _
                  "UNIQUE KEY `virtuemart_manufacturercategories_id` (`virtuemart_manufacturer_id`,`virtuemart_manufacturercategories_id`), " & _
                  "KEY `published` (`published`) " & _
                  ") ENGINE=MyISAM DEFAULT CHARSET=utf8 COMMENT='Manufacturers are those who deliver products'")

            '5. TABLE  - #__virtuemart_manufacturers_en_gb
            ra = Me("CREATE `" & vmTablePrefix & "virtuemart_manufacturers_en_gb`", _
                "CREATE TABLE IF NOT EXISTS `" & webShopDbName & "`.`" & vmTablePrefix & "virtuemart_manufacturers_en_gb` (" & _
                  "`virtuemart_manufacturer_id` int(1) unsigned NOT NULL, " & _
                  "`mf_name` varchar(180) NOT NULL DEFAULT '', " & _
                  "`mf_email` varchar(255) NOT NULL DEFAULT '', " & _
                  "`mf_desc` varchar(19000) NOT NULL DEFAULT '', " & _
                  "`mf_url` varchar(255) NOT NULL DEFAULT '', " & _
                  "`metadesc` varchar(400) NOT NULL DEFAULT '', " & _
                  "`metakey` varchar(400) NOT NULL DEFAULT '', " & _
                  "`customtitle` varchar(255) NOT NULL DEFAULT '', " & _
                  "`slug` varchar(192) NOT NULL DEFAULT '', " & _
                  "PRIMARY KEY (`virtuemart_manufacturer_id`), " & _
                  "UNIQUE KEY `slug` (`slug`) " & _
                  ") ENGINE=MyISAM DEFAULT CHARSET=utf8")

            '6. TABLE  - #__virtuemart_medias
            ra = Me("CREATE `" & vmTablePrefix & "virtuemart_medias`", _
                "CREATE TABLE IF NOT EXISTS `" & webShopDbName & "`.`" & vmTablePrefix & "virtuemart_medias` (" & _
                  "`virtuemart_media_id` int(1) unsigned NOT NULL AUTO_INCREMENT, " & _
                  "`virtuemart_vendor_id` int(1) unsigned NOT NULL DEFAULT '1', " & _
                  "`file_title` varchar(126) NOT NULL DEFAULT '', " & _
                  "`file_description` varchar(254) NOT NULL DEFAULT '', " & _
                  "`file_meta` varchar(254) NOT NULL DEFAULT '', " & _
                  "`file_class` varchar(64) NOT NULL DEFAULT '', " & _
                  "`file_mimetype` varchar(64) NOT NULL DEFAULT '', " & _
                  "`file_type` varchar(32) NOT NULL DEFAULT '', " & _
                  "`file_url` varchar(900) NOT NULL DEFAULT '', " & _
                  "`file_url_thumb` varchar(900) NOT NULL DEFAULT '', " & _
                  "`file_is_product_image` tinyint(1) NOT NULL DEFAULT '0', " & _
                  "`file_is_downloadable` tinyint(1) NOT NULL DEFAULT '0', " & _
                  "`file_is_forSale` tinyint(1) NOT NULL DEFAULT '0', " & _
                  "`file_params` varchar(12287) NOT NULL DEFAULT '', " & _
                  "`file_lang` varchar(500) NOT NULL DEFAULT '', " & _
                  "`shared` tinyint(1) NOT NULL DEFAULT '0', " & _
                  "`published` tinyint(1) NOT NULL DEFAULT '1', " & _
                  "`created_on` datetime NOT NULL DEFAULT '1900-01-01 01:01:01', " & _
                  "`created_by` int(1) NOT NULL DEFAULT '0', " & _
                  "`modified_on` datetime NOT NULL DEFAULT '1900-01-01 01:01:01', " & _
                  "`modified_by` int(1) NOT NULL DEFAULT '0', " & _
                  "`locked_on` datetime NOT NULL DEFAULT '1900-01-01 01:01:01', " & _
                  "`locked_by` int(1) NOT NULL DEFAULT '0', " & _
                  "PRIMARY KEY (`virtuemart_media_id`), " & _
                  "KEY `virtuemart_vendor_id` (`virtuemart_vendor_id`), " & _
                  "KEY `published` (`published`), " & _
                  "KEY `file_type` (`file_type`), " & _
                  "KEY `shared` (`shared`), " & _
                  "KEY `file_title` (`file_title`) " & _
                  ") ENGINE=MyISAM DEFAULT CHARSET=utf8 COMMENT='Additional Images and Files which are assigned to products'")

            '7. TABLE  - #__virtuemart_medias_tmp
            ra = Me("CREATE `" & vmTablePrefix & "virtuemart_medias_tmp`", _
                "CREATE TABLE IF NOT EXISTS `" & webShopDbName & "`.`" & vmTablePrefix & "virtuemart_medias_tmp` LIKE `" & webShopDbName & "`.`" & vmTablePrefix & "virtuemart_medias`")

            '8. TABLE  - #__virtuemart_product_categories
            ra = Me("CREATE `" & vmTablePrefix & "virtuemart_product_categories`", _
                "CREATE TABLE IF NOT EXISTS `" & webShopDbName & "`.`" & vmTablePrefix & "virtuemart_product_categories` (" & _
                  "`id` int(1) unsigned NOT NULL AUTO_INCREMENT, " & _
                  "`virtuemart_product_id` int(1) unsigned NOT NULL DEFAULT '0', " & _
                  "`virtuemart_category_id` int(1) unsigned NOT NULL DEFAULT '0', " & _
                  "`ordering` int(1) NOT NULL DEFAULT '0', " & _
                  "PRIMARY KEY (`id`), " & _
                  "UNIQUE KEY `virtuemart_product_id` (`virtuemart_product_id`,`virtuemart_category_id`), " & _
                  "KEY `ordering` (`ordering`) " & _
                  ") ENGINE=MyISAM DEFAULT CHARSET=utf8 COMMENT='Maps Products to Categories'")

            '9. TABLE  - #__virtuemart_product_categories_tmp
            ra = Me("CREATE `" & vmTablePrefix & "virtuemart_product_categories_tmp`", _
                "CREATE TABLE IF NOT EXISTS `" & webShopDbName & "`.`" & vmTablePrefix & "virtuemart_product_categories_tmp` LIKE `" & webShopDbName & "`.`" & vmTablePrefix & "virtuemart_product_categories`")

            '10. TABLE  - #__virtuemart_product_customfields
            ra = Me("CREATE `" & vmTablePrefix & "virtuemart_product_customfields`", _
                "CREATE TABLE IF NOT EXISTS `" & webShopDbName & "`.`" & vmTablePrefix & "virtuemart_product_customfields` (" & _
                  "`virtuemart_customfield_id` int(1) unsigned NOT NULL AUTO_INCREMENT COMMENT 'field id', " & _
                  "`virtuemart_product_id` int(1) NOT NULL DEFAULT '0', " & _
                  "`virtuemart_custom_id` int(1) NOT NULL DEFAULT '1' COMMENT 'custom group id', " & _
                  "`customfield_value` varchar(2500) DEFAULT NULL COMMENT 'field value', " & _
                  "`customfield_price` decimal(15,6) DEFAULT NULL COMMENT 'price', " & _
                  "`disabler` int(1) unsigned NOT NULL DEFAULT '0', " & _
                  "`override` int(1) unsigned NOT NULL DEFAULT '0', " & _
                  "`customfield_params` text COMMENT 'PARAM FOR PLUGINS', " & _
                  "`product_sku` varchar(64) DEFAULT NULL, " & _
                  "`product_gtin` varchar(64) DEFAULT NULL, " & _
                  "`product_mpn` varchar(64) DEFAULT NULL, " & _
                  "`published` tinyint(1) NOT NULL DEFAULT '1', " & _
                  "`created_on` datetime NOT NULL DEFAULT '1900-01-01 01:01:01', " & _
                  "`created_by` int(1) unsigned NOT NULL DEFAULT '0', " & _
                  "`modified_on` datetime NOT NULL DEFAULT '1900-01-01 01:01:01', " & _
                  "`modified_by` int(1) unsigned NOT NULL DEFAULT '0', " & _
                  "`locked_on` datetime NOT NULL DEFAULT '1900-01-01 01:01:01', " & _
                  "`locked_by` int(1) unsigned NOT NULL DEFAULT '0', " & _
                  "`ordering` int(1) NOT NULL DEFAULT '0', " & _
                  "PRIMARY KEY (`virtuemart_customfield_id`), " & _
                  "KEY `virtuemart_custom_id` (`virtuemart_custom_id`), " & _
                  "KEY `published` (`published`), " & _
                  "KEY `ordering` (`ordering`), " & _
                  "KEY `virtuemart_product_id` (`virtuemart_product_id`,`ordering`) " & _
                  ") ENGINE=MyISAM DEFAULT CHARSET=utf8 COMMENT='custom fields'")

            '11. TABLE  - #__virtuemart_product_customfields_tmp
            ra = Me("CREATE `" & vmTablePrefix & "virtuemart_product_customfields_tmp`", _
                "CREATE TABLE IF NOT EXISTS `" & webShopDbName & "`.`" & vmTablePrefix & "virtuemart_product_customfields_tmp` LIKE `" & webShopDbName & "`.`" & vmTablePrefix & "virtuemart_product_customfields`")

            '12. TABLE  - #__virtuemart_product_manufacturers
            ra = Me("CREATE `" & vmTablePrefix & "virtuemart_product_manufacturers`", _
                "CREATE TABLE IF NOT EXISTS `" & webShopDbName & "`.`" & vmTablePrefix & "virtuemart_product_manufacturers` (" & _
                  "`id` int(1) unsigned NOT NULL AUTO_INCREMENT, " & _
                  "`virtuemart_product_id` int(1) DEFAULT '0', " & _
                  "`virtuemart_manufacturer_id` int(1) DEFAULT '0', " & _
                  "PRIMARY KEY (`id`), " & _
                  "UNIQUE KEY `virtuemart_product_id` (`virtuemart_product_id`,`virtuemart_manufacturer_id`) " & _
                  ") ENGINE=MyISAM DEFAULT CHARSET=utf8 COMMENT='Maps a product to a manufacturer'")

            '13. TABLE  - #__virtuemart_product_manufacturers_tmp
            ra = Me("CREATE `" & vmTablePrefix & "virtuemart_product_manufacturers_tmp`", _
                "CREATE TABLE IF NOT EXISTS `" & webShopDbName & "`.`" & vmTablePrefix & "virtuemart_product_manufacturers_tmp` LIKE `" & webShopDbName & "`.`" & vmTablePrefix & "virtuemart_product_manufacturers`")

            '14. TABLE  - #__virtuemart_product_medias
            ra = Me("CREATE `" & vmTablePrefix & "virtuemart_product_medias`", _
                "CREATE TABLE IF NOT EXISTS `" & webShopDbName & "`.`" & vmTablePrefix & "virtuemart_product_medias` (" & _
                  "`id` int(1) unsigned NOT NULL AUTO_INCREMENT, " & _
                  "`virtuemart_product_id` int(1) unsigned NOT NULL DEFAULT '0', " & _
                  "`virtuemart_media_id` int(1) unsigned NOT NULL DEFAULT '0', " & _
                  "`ordering` int(1) NOT NULL DEFAULT '0', " & _
                  "PRIMARY KEY (`id`), " & _
                  "UNIQUE KEY `virtuemart_product_id` (`virtuemart_product_id`,`virtuemart_media_id`), " & _
                  "KEY `virtuemart_media_id` (`virtuemart_media_id`), " & _
                  "KEY `ordering` (`virtuemart_product_id`,`ordering`) " & _
                  ") ENGINE=MyISAM DEFAULT CHARSET=utf8")

            '15. TABLE  - #__virtuemart_product_medias_tmp
            ra = Me("CREATE `" & vmTablePrefix & "virtuemart_product_medias_tmp`", _
                "CREATE TABLE IF NOT EXISTS `" & webShopDbName & "`.`" & vmTablePrefix & "virtuemart_product_medias_tmp` LIKE `" & webShopDbName & "`.`" & vmTablePrefix & "virtuemart_product_medias`")

            '16. TABLE  - #__virtuemart_product_prices
            ra = Me("CREATE `" & vmTablePrefix & "virtuemart_product_prices`", _
                "CREATE TABLE IF NOT EXISTS `" & webShopDbName & "`.`" & vmTablePrefix & "virtuemart_product_prices` (" & _
                  "`virtuemart_product_price_id` int(1) unsigned NOT NULL AUTO_INCREMENT, " & _
                  "`virtuemart_product_id` int(1) unsigned NOT NULL DEFAULT '0', " & _
                  "`virtuemart_shoppergroup_id` int(1) unsigned NOT NULL DEFAULT '0', " & _
                  "`product_price` decimal(15,6) DEFAULT '0.000000', " & _
                  "`override` tinyint(1) DEFAULT '0', " & _
                  "`product_override_price` decimal(15,5) DEFAULT '0.00000', " & _
                  "`product_tax_id` int(1) DEFAULT '0', " & _
                  "`product_discount_id` int(1) DEFAULT '0', " & _
                  "`product_currency` smallint(1) DEFAULT '0', " & _
                  "`product_price_publish_up` datetime NOT NULL DEFAULT '1900-01-01 01:01:01', " & _
                  "`product_price_publish_down` datetime NOT NULL DEFAULT '1900-01-01 01:01:01', " & _
                  "`price_quantity_start` int(1) unsigned NOT NULL DEFAULT '0', " & _
                  "`price_quantity_end` int(1) unsigned NOT NULL DEFAULT '0', " & _
                  "`created_on` datetime NOT NULL DEFAULT '1900-01-01 01:01:01', " & _
                  "`created_by` int(1) NOT NULL DEFAULT '0', " & _
                  "`modified_on` datetime NOT NULL DEFAULT '1900-01-01 01:01:01', " & _
                  "`modified_by` int(1) NOT NULL DEFAULT '0', " & _
                  "`locked_on` datetime NOT NULL DEFAULT '1900-01-01 01:01:01', " & _
                  "`locked_by` int(1) NOT NULL DEFAULT '0', " & _
                  "PRIMARY KEY (`virtuemart_product_price_id`), " & _
                  "KEY `virtuemart_shoppergroup_id` (`virtuemart_shoppergroup_id`), " & _
                  "KEY `product_price_publish_up` (`product_price_publish_up`), " & _
                  "KEY `product_price_publish_down` (`product_price_publish_down`), " & _
                  "KEY `price_quantity_start` (`price_quantity_start`), " & _
                  "KEY `price_quantity_end` (`price_quantity_end`), " & _
                  "KEY `virtuemart_product_id` (`virtuemart_product_id`), " & _
                  "KEY `product_price` (`product_price`) " & _
                  ") ENGINE=MyISAM DEFAULT CHARSET=utf8 COMMENT='Holds price records for a product'")

            '17. TABLE  - #__virtuemart_product_prices_tmp
            ra = Me("CREATE `" & vmTablePrefix & "virtuemart_product_prices_tmp`", _
                "CREATE TABLE IF NOT EXISTS `" & webShopDbName & "`.`" & vmTablePrefix & "virtuemart_product_prices_tmp` LIKE `" & webShopDbName & "`.`" & vmTablePrefix & "virtuemart_product_prices`")


            '18. TABLE  - #__virtuemart_products virtuemart_product_id
            ra = Me("CREATE `" & vmTablePrefix & "virtuemart_products`", _
                "CREATE TABLE IF NOT EXISTS `" & webShopDbName & "`.`" & vmTablePrefix & "virtuemart_products` (" & _
                  "`virtuemart_product_id` int(1) unsigned NOT NULL AUTO_INCREMENT, " & _
                  "`virtuemart_vendor_id` int(1) unsigned NOT NULL DEFAULT '1', " & _
                  "`product_parent_id` int(1) unsigned NOT NULL DEFAULT '0', " & _
                  "`product_sku` varchar(255) DEFAULT NULL, " & _
                  "`product_gtin` varchar(64) DEFAULT NULL, " & _
                  "`product_mpn` varchar(64) DEFAULT NULL, " & _
                  "`product_weight` decimal(10,4) DEFAULT '0.0000', " & _
                  "`product_weight_uom` varchar(7) DEFAULT NULL, " & _
                  "`product_length` decimal(10,4) DEFAULT '0.0000', " & _
                  "`product_width` decimal(10,4) DEFAULT '0.0000', " & _
                  "`product_height` decimal(10,4) DEFAULT '0.0000', " & _
                  "`product_lwh_uom` varchar(7) DEFAULT NULL, " & _
                  "`product_url` varchar(255) DEFAULT NULL, " & _
                  "`product_in_stock` int(1) NOT NULL DEFAULT '0', " & _
                  "`product_ordered` int(1) NOT NULL DEFAULT '0', " & _
                  "`product_stockhandle` varchar(24) NOT NULL DEFAULT '0', " & _
                  "`low_stock_notification` int(1) unsigned NOT NULL DEFAULT '0', " & _
                  "`product_available_date` datetime NOT NULL DEFAULT '1900-01-01 01:01:01', " & _
                  "`product_availability` varchar(32) DEFAULT NULL, " & _
                  "`product_special` tinyint(1) NOT NULL DEFAULT '0', " & _
                  "`product_discontinued` tinyint(1) NOT NULL DEFAULT '0', " & _
                  "`product_sales` int(1) unsigned NOT NULL DEFAULT '0', " & _
                  "`product_unit` varchar(8) DEFAULT NULL, " & _
                  "`product_packaging` decimal(8,4) DEFAULT '0.0000', " & _
                  "`product_params` varchar(255) NOT NULL, " & _
                  "`hits` int(1) DEFAULT '0', " & _
                  "`intnotes` text, " & _
                  "`metarobot` varchar(400) DEFAULT NULL, " & _
                  "`metaauthor` varchar(400) DEFAULT NULL, " & _
                  "`layout` varchar(16) DEFAULT NULL, " & _
                  "`published` tinyint(1) NOT NULL DEFAULT '0', " & _
                  "`pordering` int(1) unsigned NOT NULL DEFAULT '0', " & _
                  "`created_on` datetime NOT NULL DEFAULT '1900-01-01 01:01:01', " & _
                  "`created_by` int(1) NOT NULL DEFAULT '0', " & _
                  "`modified_on` datetime NOT NULL DEFAULT '1900-01-01 01:01:01', " & _
                  "`modified_by` int(1) NOT NULL DEFAULT '0', " & _
                  "`locked_on` datetime NOT NULL DEFAULT '1900-01-01 01:01:01', " & _
                  "`locked_by` int(1) NOT NULL DEFAULT '0', " & _
                  "PRIMARY KEY (`virtuemart_product_id`), " & _
                  "KEY `virtuemart_vendor_id` (`virtuemart_vendor_id`), " & _
                  "KEY `product_parent_id` (`product_parent_id`), " & _
                  "KEY `product_special` (`product_special`), " & _
                  "KEY `product_in_stock` (`product_in_stock`), " & _
                  "KEY `product_ordered` (`product_ordered`), " & _
                  "KEY `published` (`published`), " & _
                  "KEY `pordering` (`pordering`), " & _
                  "KEY `created_on` (`created_on`), " & _
                  "KEY `modified_on` (`modified_on`), " & _
                  "KEY `product_discontinued` (`product_discontinued`) " & _
                  ") ENGINE=MyISAM DEFAULT CHARSET=utf8 COMMENT='All products are stored here.'")

            '19. TABLE  - #__virtuemart_products_en_gb
            ra = Me("CREATE `" & vmTablePrefix & "virtuemart_products_en_gb`", _
                "CREATE TABLE IF NOT EXISTS `" & webShopDbName & "`.`" & vmTablePrefix & "virtuemart_products_en_gb` (" & _
                  "`virtuemart_product_id` int(1) unsigned NOT NULL, " & _
                  "`product_s_desc` varchar(2000) NOT NULL DEFAULT '', " & _
                  "`product_desc` varchar(18400) NOT NULL DEFAULT '', " & _
                  "`product_name` varchar(180) NOT NULL DEFAULT '', " & _
                  "`metadesc` varchar(400) NOT NULL DEFAULT '', " & _
                  "`metakey` varchar(400) NOT NULL DEFAULT '', " & _
                  "`customtitle` varchar(255) NOT NULL DEFAULT '', " & _
                  "`slug` varchar(192) NOT NULL DEFAULT '', " & _
                  "PRIMARY KEY (`virtuemart_product_id`), " & _
                  "UNIQUE KEY `slug` (`slug`) " & _
                  ") ENGINE=MyISAM DEFAULT CHARSET=utf8")

            ' Leaves the method after the last table; the empty Finally still runs on the way out,
            ' and the Catch is reached only when something above throws.
            Exit Sub
        Catch ex As Exception
            ' The exception goes to the shared handler and is not rethrown, so the method returns
            ' normally to its caller whether all statements ran or only the ones before the
            ' failure.
            renriZa.renriZaVariables.talderexErrorHandler(ex)
        Finally

        End Try
    End Sub


    ''' <summary>
    ''' Applies a schema change to three master tables (delivery, invoice and quotation) in the
    ''' database resolved for 13616. It first redefines the mdate column of each table, then drops
    ''' two indexes from each. Only after all nine statements does it call CreateUpdateFlag with the
    ''' same database name. Unlike web_structure, none of these statements carries an IF EXISTS
    ''' guard.
    ''' </summary>
    Private Sub _13616_structure()
        ' One Try covers the whole sequence, so an exception from any statement skips everything
        ' after it, including the CreateUpdateFlag call.
        Try
            Dim strDatabaseName As String

            ' Resolved through the same helper as in web_structure, but with the key 13616 instead
            ' of web. The table names below start with the same digits and, like the database
            ' name, are wrapped in backticks, so the statements do not depend on a current default
            ' database.
            strDatabaseName = talderexGV.talderexDatabaseName("13616", False, "")

            ' CHANGE COLUMN with mdate named twice keeps the column name and replaces its whole
            ' definition, setting the type, NOT NULL and the 2000-01-01 default in one step. Any
            ' attribute not repeated here is dropped from the column. Running the statement again
            ' with the same definition leaves the column unchanged.
            ra = Me("ALTER `13616_72_delivery_mst` - `mdate`", "ALTER TABLE `" & strDatabaseName & "`.`13616_72_delivery_mst` CHANGE COLUMN `mdate` `mdate` DATE NOT NULL DEFAULT '2000-01-01'")
            ' Same redefinition for the invoice master table. Each ALTER TABLE is its own
            ' statement, so alterations already applied to earlier tables stay in place if a later
            ' one fails.
            ra = Me("ALTER `13616_73_invoice_mst` - `mdate`", "ALTER TABLE `" & strDatabaseName & "`.`13616_73_invoice_mst` CHANGE COLUMN `mdate` `mdate` DATE NOT NULL DEFAULT '2000-01-01'")
            ' The quotation master table gets the same mdate definition, so all three master
            ' tables share the same column rules before their indexes are dropped.
            ra = Me("ALTER `13616_74_quotation_mst` - `mdate`", "ALTER TABLE `" & strDatabaseName & "`.`13616_74_quotation_mst` CHANGE COLUMN `mdate` `mdate` DATE NOT NULL DEFAULT '2000-01-01'")


            ' Drops ind_notefull and then ind_delnofull from each master table in turn. MySQL
            ' rejects DROP INDEX without IF EXISTS when the index is already gone, as on a
            ' database where this step already ran. If that rejection surfaces here as an
            ' exception, the Try stops at the first missing index, and the later drops and
            ' CreateUpdateFlag are skipped.
            ra = Me("ALTER `13616_72_delivery_mst` - DROP ind_notefull", " ALTER TABLE `" & strDatabaseName & "`.`13616_72_delivery_mst` DROP INDEX `ind_notefull`")
            ' The two drops are separate statements, so the first can succeed while this one
            ' fails, leaving the table with only one of its two indexes removed.
            ra = Me("ALTER `13616_72_delivery_mst` - DROP ind_delnofull", " ALTER TABLE `" & strDatabaseName & "`.`13616_72_delivery_mst` DROP INDEX `ind_delnofull`")
            ' The invoice master table loses the same pair of indexes, in the same order as the
            ' delivery table.
            ra = Me("ALTER `13616_73_invoice_mst` - DROP ind_notefull", " ALTER TABLE `" & strDatabaseName & "`.`13616_73_invoice_mst` DROP INDEX `ind_notefull`")
            ' Dropping an index removes only the index; the columns it covered and their data stay
            ' in the table.
            ra = Me("ALTER `13616_73_invoice_mst` - DROP ind_delnofull", " ALTER TABLE `" & strDatabaseName & "`.`13616_73_invoice_mst` DROP INDEX `ind_delnofull`")
            ' The quotation master table comes last. The statements touch different tables, so
            ' their order matters only for how far the sequence gets when one of them fails.
            ra = Me("ALTER `13616_74_quotation_mst` - DROP ind_notefull", " ALTER TABLE `" & strDatabaseName & "`.`13616_74_quotation_mst` DROP INDEX `ind_notefull`")
            ' This is the last statement before the flag call; reaching the next line means none
            ' of the nine statements raised an exception.
            ra = Me("ALTER `13616_74_quotation_mst` - DROP ind_delnofull", " ALTER TABLE `" & strDatabaseName & "`.`13616_74_quotation_mst` DROP INDEX `ind_delnofull`")

            ' Called once with the resolved database name, after the schema changes rather than
            ' before. It therefore runs only when every statement above finished without an
            ' exception; web_structure has no such call.
            CreateUpdateFlag(strDatabaseName)

        Catch ex As Exception
            ' As in web_structure, the exception goes to the shared handler and is not rethrown.
            ' The method returns normally to its caller, and CreateUpdateFlag is not called on
            ' this path.
            renriZa.renriZaVariables.talderexErrorHandler(ex)
        Finally

        End Try
    End Sub


End Class
