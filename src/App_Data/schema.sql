CREATE TABLE IF NOT EXISTS ad_impression (
    ad_id smallint,
    user_name text,
    url text,
    image_name text,
    impressions integer,
    clicks integer
);
