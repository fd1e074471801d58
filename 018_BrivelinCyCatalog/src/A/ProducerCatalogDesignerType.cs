namespace A
{
    /// <summary>
    /// Kind of a producer catalog designer entry: a pattern document or a media file.
    /// </summary>
    internal enum ProducerCatalogDesignerType
    {
        Pattern,
        Media
    }
}
