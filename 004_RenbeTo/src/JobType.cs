namespace RenbeTo
{
    /// <summary>
    /// Kind of job: a first stage, or a second stage that names its first stage's job id
    /// (JobSettings.Stage1JobId).
    /// </summary>
    public enum JobType
    {
        Stage1,
        Stage2
    }
}
